' Helpers for a purchase register form: they turn two-digit month codes into short names, rewrite
' an XML string into a fixed file under pfFolderPath without its UDF and CLASSNAME lines, map
' column numbers to letters, release COM objects, and delete columns from the active sheet of the
' Excel add-in. The three column routines each walk from the last used column down to column 1, so
' deleting a column only shifts columns already checked. Every routine catches and discards
' exceptions, so a step that fails can leave the file or sheet partly changed without any notice.
Imports System.IO
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.xml
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any input other than "01" through "12", including "1" without a leading zero, falls through
    ''' and is returned unchanged.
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
        Dim lines As String()
        Dim linesList As List(Of String)
        Try
            Try
                ' The earlier file is deleted first, and a failure there is ignored because
                ' WriteAllLines below overwrites the file anyway.
                If System.IO.File.Exists(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ' CRLF is listed before the single-character endings, so a Windows line break is
            ' matched as one separator and does not yield an extra empty line.
            lines = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            linesList = New List(Of String)(lines)
            ' Walking backwards lets RemoveAt run without skipping the element that slides into
            ' the removed index.
            For i As Integer = linesList.Count - 1 To 0 Step -1
                ' Lines are dropped whole, so any other content on the same line as these tags is
                ' lost as well.
                If linesList(i).Contains("<UDF:") Or linesList(i).Contains("</UDF:") Then
                    linesList.RemoveAt(i)
                ElseIf linesList(i).Contains("CLASSNAME") Or linesList(i).Contains("/CLASSNAME") Then
                    linesList.RemoveAt(i)
                End If
            Next
            File.WriteAllLines(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML", linesList)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Converts a 1-based column number to letters, covering A through ZZ. For example, 28 becomes
    ''' num 27; 27\26=1 gives "A" and 27 Mod 26=1 gives "B", so the result is "AB". Inputs below 1
    ''' or above 702 return "-".
    ''' </summary>
    Private Function ConvertToLetter(ByVal num As Integer) As String
        num = num - 1
        If num < 0 Or num >= 702 Then Return "-"
        If num < 26 Then Return Chr(Asc("A") + num)
        Return Chr(Asc("A") + (num \ 26) - 1) + Chr(Asc("A") + num Mod 26)
    End Function

    ''' <summary>
    ''' obj is passed ByVal, so setting it to Nothing clears only the local copy. GC.Collect runs
    ''' whether or not the release succeeded.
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

    Private Sub TL_DeleteColumn()
        Try
            ' The last used column is the first used column plus the used-range width minus one.
            ' For example, a range starting at C and four columns wide gives 3+4-1=6, so the scan
            ' starts at column F.
            Dim Rowcount As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1

            For x1 As Long = Rowcount To 1 Step -1
                ' CountA of zero means no cell in the entire column holds a value.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(x1)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(x1).EntireColumn.Delete()
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub

    Private Sub TL_BlankColumn()
        Try
            Dim Rowcount As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1
            For x1 As Long = Rowcount To 1 Step -1
                ' A column with exactly one non-empty cell is removed only when that cell is in
                ' row 1, which means the column holds only a header.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(x1)) = 1 Then
                    If Not Globals.ThisAddIn.Application.ActiveSheet.cells(1, x1).value Is Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(x1).EntireColumn.Delete()
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Uses the same test and deletion as TL_BlankColumn: header-only columns are removed while
    ''' scanning from right to left.
    ''' </summary>
    Private Sub EmpCol()
        Try
            Dim Rowcount As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1

            For x1 As Long = Rowcount To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(x1)) = 1 Then
                    If Not Globals.ThisAddIn.Application.ActiveSheet.cells(1, x1).value Is Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(x1).EntireColumn.Delete()
                    End If
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub

End Class
