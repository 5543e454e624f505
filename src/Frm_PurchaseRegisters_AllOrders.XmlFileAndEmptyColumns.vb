' Helpers for the purchase-register form that act on files and on Excel's active sheet.
' GetNewXMLFile writes an XML string to a fixed test_Db.XML path under
' GlobalVariable1.pfFolderPath, first deleting any old copy, then dropping every line that holds a
' UDF tag. getMonthName turns a two-digit month into its short name. releaseObject1 releases a COM
' object and forces a collection. Del_EmpCol removes blank columns from the active worksheet.
Partial Public Class Frm_PurchaseRegisters_AllOrders
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only the exact strings "01" to "12" match; any other input, such as "1" or "13", is returned
    ''' unchanged.
    ''' </summary>
    Private Function getMonthName(Num As String) As String
        Try
            Select Case Num
                Case "01"
                    Return "Jan"
                Case "02"
                    Return "Feb"
                Case "03"
                    Return "Mar"
                Case "04"
                    Return "Apr"
                Case "05"
                    Return "May"
                Case "06"
                    Return "Jun"
                Case "07"
                    Return "Jul"
                Case "08"
                    Return "Aug"
                Case "09"
                    Return "Sep"
                Case "10"
                    Return "Oct"
                Case "11"
                    Return "Nov"
                Case "12"
                    Return "Dec"
            End Select
        Catch ex As Exception
        End Try

        Return Num
    End Function

    Private Sub GetNewXMLFile(XmlStr As String)
        Dim XmlLines() As String
        Dim XmlList As List(Of String)
        Try
            If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                ' A failed delete is ignored, and the write below still replaces the file.
                System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
            End If
        Catch ex As Exception
        End Try
        Try
            ' Splitting on all three line-ending styles gives one entry per line, even with mixed
            ' endings.
            XmlLines = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            XmlList = New List(Of String)(XmlLines)
            ' Going backward keeps RemoveAt from shifting lines not yet checked.
            For i As Integer = XmlList.Count() - 1 To 0 Step -1
                If XmlList(i).Contains("<UDF:") = True Or XmlList(i).Contains("</UDF:") = True Then
                    XmlList.RemoveAt(i)
                End If
            Next
            System.IO.File.WriteAllLines(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", XmlList)
        Catch ex As Exception
            ' Split and write errors reach the caller, unlike delete errors.
            Throw
        End Try
    End Sub

    Private Sub releaseObject1(ByVal obj As Object)

        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' Runs whether or not the release succeeded.
            GC.Collect()
        End Try


    End Sub
    Private Sub Del_EmpCol()
        Try
            Dim last As Long
            ' Last used column number: a used range starting at column 3 and four columns wide
            ' gives 3+4-1=6.
            last = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1

            ' Going backward keeps deletions from shifting columns not yet checked.
            For index As Long = last To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(index)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(index).EntireColumn.Delete()
                End If
            Next
            ' Any error stops the remaining deletions without notice.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        Catch ex As Exception

        End Try
    End Sub

End Class
