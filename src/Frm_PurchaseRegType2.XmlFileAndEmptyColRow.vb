' Helpers for a purchase-register form in an Excel add-in. They close the form and restore Excel's
' screen updating and alerts, and turn two-digit month codes into short names. They write a
' filtered copy of an XML string to a fixed file under pfFolderPath, map column numbers to letters
' and release COM objects. They also limit key presses to digits and remove header-only columns
' and blank rows from the active sheet before saving it. The radio-button handlers show or hide
' the custom period group.
Imports System.Management
Imports System.Net.Mail
Imports System.Windows.Forms
Imports System.Xml
Imports System.Data.OleDb
Imports System.Xml.XPath

Partial Public Class Frm_PurchaseRegType2
    Inherits System.Windows.Forms.Form

#Region "FUNCTION"

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Only the exact strings "01" to "12" are mapped; anything else, such as "1" or "13", is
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

    Private Sub GetNewXMLFile(XmlStr As String)
        Try
            Try
                ' A failed delete is ignored; WriteAllLines below overwrites the file anyway.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            ' All three line-ending forms are split so each line can be filtered on its own.
            Dim XmlLines As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim Lines As New List(Of String)(XmlLines)

            ' Walking backwards keeps RemoveAt from shifting lines not yet checked. Any line
            ' containing a UDF tag or CLASSNAME is dropped whole.
            For i As Integer = Lines.Count - 1 To 0 Step -1
                If Lines(i).Contains("<UDF:") = True Or Lines(i).Contains("</UDF:") = True Then
                    Lines.RemoveAt(i)
                ElseIf Lines(i).Contains("CLASSNAME") = True Or Lines(i).Contains("/CLASSNAME") = True Then
                    Lines.RemoveAt(i)
                End If
            Next
            System.IO.File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", Lines)
        Catch ex As Exception
        End Try
    End Sub

    Private Function ConvertToLetter(ByVal num As Integer) As String
        Dim result As String
        ' Shifting to zero-based gives 1 -> "A" and 26 -> "Z". 27 becomes 26, giving Chr(1+64) &
        ' Chr(0+65) = "AA", and 702 gives "ZZ". Numbers outside 1..702 return "-".
        num -= 1
        If num < 0 Or num >= 702 Then
            result = "-"
            ConvertToLetter = result
        Else
            If num < 26 Then ConvertToLetter = Chr(num + 65) Else ConvertToLetter = Chr(CInt(num \ 26) + 64) & Chr(num Mod 26 + 65)
        End If
    End Function

    ''' <summary>
    ''' obj is passed ByVal, so setting it to Nothing clears only this copy. GC.Collect runs even
    ''' when the release throws.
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

    Private Sub Txt_YearBegin_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' Backspace (8) and the digits 48 to 57 pass; every other key is marked handled and is not
        ' typed.
        If Asc(e.KeyChar) <> 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub EmpCol()
        Try
            ' Columns are visited right to left so that a deletion does not skip the next column.
            For idx As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count To 1 Step -1
                ' A column with exactly one filled cell, and that cell in row 1, holds only a
                ' header and is deleted.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(idx)) = 1 Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, idx).value IsNot Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(idx).EntireColumn.Delete
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub EmpRow()
        Try
            GlobalVariable1.StartPrB()
            ' Starts at the last used row, UsedRange.Row + Rows.Count - 1 (for example 3 + 10 - 1
            ' = 12), and goes up so deletions don't skip rows.
            For idx As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1 To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(idx)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(idx).entirerow.delete
                End If
            Next
            ' Alerts are off only while saving, and both the success and error paths switch them
            ' back on and call EndPrb.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveWorkbook.Save
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndPrb()
        Catch ex As Exception
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndPrb()
        End Try
    End Sub

#End Region

#Region "RADIO BUTTON"
    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway_Ext.CheckedChanged
        If Rb_TallyGateway_Ext.Checked = True Then
            Grp_Custom_Ext.Visible = False
        End If
    End Sub

    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom_Ext.CheckedChanged
        If Rb_Custom_Ext.Checked = True Then
            ' The active financial year start and end are loaded before the custom group becomes
            ' visible.
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            Grp_Custom_Ext.Visible = True
        End If
    End Sub
#End Region

End Class
