' Removes a given character from cells of the current Excel selection, maps two-digit month
' numbers to short names, and writes an XML string to a fixed file after dropping lines with UDF
' tags. The selection loop keeps its sizes and current cell value in form-level fields, which each
' call overwrites. COM references are freed by a helper that also forces a garbage collection.
Imports System.Xml
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_TransHoliday
    Inherits System.Windows.Forms.Form

    Dim intRows As Integer
    Dim intCols As Integer
    Dim CellValue As String
    Dim rowrange As Integer
    Dim sel_Rowindex As Integer
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    'TFS#2201
    Private Sub RemoveNegative(Schar As Char)
        intCols = Globals.ThisAddIn.Application.Selection.Columns.Count
        intRows = Globals.ThisAddIn.Application.Selection.Rows.Count
        rowrange = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
        ' A whole-column selection reports 1048576 rows, Excel's sheet limit, so the loop is
        ' capped at the used range's row count; selecting column B on a sheet using 40 rows visits
        ' 40 rows.
        If intRows = 1048576 Then
            intRows = rowrange
        End If
        sel_Rowindex = Globals.ThisAddIn.Application.ActiveCell.Row
        For i As Integer = 1 To intRows 'TFS#1185
            For j As Integer = 1 To intCols 'TFS#1185
                ' When the active cell is in row 1, the first row is treated as a header: i jumps
                ' to 2, row 2 is handled across all columns in the first outer pass, and the outer
                ' loop resumes at 3.
                If sel_Rowindex = 1 And i = 1 Then
                    i = 2
                    Dim a = Globals.ThisAddIn.Application.Selection.Cells(i, j)
                    Try
                        CellValue = Globals.ThisAddIn.Application.Selection.Cells(i, j).value
                        ' Comparing a String to Nothing also matches an empty string, so blank
                        ' cells are skipped; a value that can't convert to String raises, and the
                        ' Catch skips that cell.
                        If CellValue = Nothing Then Continue For
                        If CellValue.Contains(Schar) Then
                            CellValue = CellValue.Replace(Schar, "")
                            Globals.ThisAddIn.Application.Selection.Cells(i, j).value = CellValue
                        End If
                    Catch ex As Exception
                        Continue For
                    End Try
                    a = Nothing
                Else
                    Dim a = Globals.ThisAddIn.Application.Selection.Cells(i, j)
                    Try
                        CellValue = Globals.ThisAddIn.Application.Selection.Cells(i, j).value
                        If CellValue = Nothing Then Continue For
                        If CellValue.Contains(Schar) Then
                            CellValue = CellValue.Replace(Schar, "")
                            Globals.ThisAddIn.Application.Selection.Cells(i, j).value = CellValue
                        End If
                    Catch ex As Exception
                        Continue For
                    End Try
                    a = Nothing
                End If
            Next
        Next
    End Sub
    ''End of TFS#2201
    Private Function getMonthName(Num As String) As String
        Try
            ' Only the exact strings "01" to "12" map to names; anything else, such as "1" or
            ' "13", falls through and is returned unchanged.
            If Num = "01" Then : Return "Jan"
            ElseIf Num = "02" Then : Return "Feb"
            ElseIf Num = "03" Then : Return "Mar"
            ElseIf Num = "04" Then : Return "Apr"
            ElseIf Num = "05" Then : Return "May"
            ElseIf Num = "06" Then : Return "Jun"
            ElseIf Num = "07" Then : Return "Jul"
            ElseIf Num = "08" Then : Return "Aug"
            ElseIf Num = "09" Then : Return "Sep"
            ElseIf Num = "10" Then : Return "Oct"
            ElseIf Num = "11" Then : Return "Nov"
            ElseIf Num = "12" Then : Return "Dec"

            End If
        Catch ex As Exception

        End Try
        Return Num
    End Function
    Private Sub GetNewXMLFile(XmlStr As String)
        Try
            Try
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Dim textLines As String()
            Dim oString As List(Of String)
            textLines = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            oString = New List(Of String)(textLines)
            ' Walking backwards lets RemoveAt drop a line without shifting the indexes still to be
            ' visited; any line holding a UDF opening or closing tag is removed whole.
            For i As Integer = oString.Count - 1 To 0 Step -1
                If oString(i).Contains("<UDF:") Or oString(i).Contains("</UDF:") Then
                    oString.RemoveAt(i)
                End If
            Next
            File.WriteAllLines(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", oString)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            ' obj is passed ByVal, so this clears only the local copy and leaves the caller's
            ' reference set.
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub
End Class
