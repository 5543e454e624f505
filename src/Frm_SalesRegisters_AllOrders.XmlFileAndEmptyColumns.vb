' Groups four independent helpers for the sales register form: two-digit month codes become short
' month names, an XML string is written to a fixed file under pfFolderPath with its UDF tag lines
' removed, COM objects are released, and empty columns are deleted from the active worksheet.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports System.Xml
Imports Newtonsoft.Json
Imports Newtonsoft.Json.JsonConvert
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Data.OleDb
Imports Outlook = Microsoft.Office.Interop.Outlook

Partial Public Class Frm_SalesRegisters_AllOrders
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Only the exact strings "01" to "12" match; others, such as "1" or "13", are returned
    ''' unchanged.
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
            If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
            End If
        Catch ex As Exception

        End Try

        Try
            ' vbCrLf comes first so a CR LF pair splits as one break instead of leaving empty
            ' lines.
            Dim words As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim sList As List(Of String) = New List(Of String)(words)

            ' Walks backward so RemoveAt does not shift entries not yet visited.
            For i As Integer = sList.Count - 1 To 0 Step -1

                ' The whole line is dropped, including anything else on it besides the UDF tag.
                If sList(i).Contains("<UDF:") Or sList(i).Contains("</UDF:") Then
                    sList.RemoveAt(i)
                End If

            Next i

            File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", sList)
        Catch ex As Exception
            ' Write errors reach the caller, unlike a failed delete above.
            Throw
        End Try


    End Sub

    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            ' Because obj is ByVal, this clears only the local copy; GC.Collect in Finally runs
            ' either way.
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

    Private Sub Del_EmpCol()
        Try

            Dim ColCount As Long
            ' Last used column, e.g. a used range starting at column 3 with 5 columns gives 3 + 5
            ' - 1 = 7.
            ColCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1
            Dim i As Long

            ' Right to left so deletions do not shift columns still to be checked.
            For i = ColCount To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete
                End If
            Next
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        Catch ex As Exception

        End Try
    End Sub

End Class
