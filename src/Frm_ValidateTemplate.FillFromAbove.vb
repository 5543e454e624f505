' Fills gaps downward in the active sheet's Date, LedgerName, VchType and VchNumber columns. Blank
' cells in each column get the value of the nearest filled cell above, and the column's number
' format is kept. Each step works through Excel's current selection, so every Select must come
' before the Selection call that follows it. After each column is filled, column A is formatted as
' dates and suffixed row-1 headings are renamed. Errors in each step are swallowed and the next
' step still runs. The file also holds helpers that write XML without its UDF lines to a per-user
' file, turn a month number into its abbreviation and release COM objects.
Imports Microsoft.Office.Core
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.IO
Imports Newtonsoft.Json
Imports System.Xml
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.Text
Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Tab
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic

Partial Public Class Frm_ValidateTemplate
    Inherits System.Windows.Forms.Form

    Private Sub FillFromAbove()
        GlobalVariable1.STartProgressBar()
        Dim ColumnList As New List(Of String)
        Dim ColumnName As String
        Dim SheetName As String
        SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
        ColumnList.Clear()

        ColumnList.Add("Date")
        ColumnList.Add("LedgerName")
        ColumnList.Add("VchType")
        ColumnList.Add("VchNumber")

        Dim SearchColumnName As String = Nothing
        Dim SearchCol As String = Nothing
        Dim Col As Integer = 0
        ' The used range's row count is taken as the last row number, which holds only while the
        ' used range starts at row 1.
        Dim EndRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Dim EndCol As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

        For i As Integer = 0 To ColumnList.Count - 1 Step 1

            SearchColumnName = ColumnList(i).ToString

            ' Headings are compared with everything but letters, digits and underscores stripped,
            ' so a heading "Ledger Name" matches "LedgerName".
            SearchCol = System.Text.RegularExpressions.Regex.Replace(SearchColumnName, "[^A-Za-z0-9_]", "")

            Col = 0
            Try
                ' The loop scans row 1 across the used columns.
                Dim TempEndRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                Dim TempString As String = Nothing

                For nn As Integer = 1 To TempEndRow
                    ' An empty header cell is read as an empty string and the search goes on
                    ' for this heading.
                    TempString = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, nn).Value
                    TempString = System.Text.RegularExpressions.Regex.Replace(If(TempString, ""), "[^A-Za-z0-9_]", "")
                    If TempString = SearchCol Then
                        Col = nn
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try

            If Col = 0 Then Continue For

            Globals.ThisAddIn.Application.Worksheets(SheetName).Select()

            ' The range starts at row 3, so rows 1 and 2 are never cleared or filled.
            Dim unknown As Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, Col), Globals.ThisAddIn.Application.Cells(EndRow, Col))

            unknown.Select()

            Dim RawColNumberFormat As String = Nothing 'declare for memory optimise
            ' After the Select, the active cell is the row-3 cell, and its format is reapplied
            ' once the fill has turned formulas into values.
            RawColNumberFormat = Globals.ThisAddIn.Application.ActiveCell.NumberFormat

            Dim cell As String = Nothing ' declare for memory optimise
            Try
                ' A cell holding an empty string reads as "" just like an empty one. Clearing it
                ' makes it truly blank, so SpecialCells finds it below.
                For Each cel As Excel.Range In unknown
                    cell = cel.Value
                    If cell = "" Then
                        cel.Clear()
                    End If
                Next
            Catch ex As Exception

            End Try
            Dim ValueFilled As Integer = 1

            unknown.Select()
            Try
                For Each cel As Excel.Range In unknown
                    cell = cel.Value
                    If cell = "" Then
                        ' The address has the form "$C$7", which splits into "", "C" and "7", so
                        ' index 2 gives row 7.
                        ValueFilled = Split(cel.Address, "$")(2)
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.Worksheets(SheetName).Select()
            ' If no blank was found, ValueFilled stays 1. SpecialCells then finds no blanks and
            ' throws, which skips the fill for this heading; the heading replacements still run.
            Dim blanks As Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(ValueFilled, Col), Globals.ThisAddIn.Application.Cells(EndRow, Col))
            blanks.Select()
            Try
                ' All blanks get the formula "=R[-1]C" at once, so a run chains upward. If C7 and
                ' C8 are blank, C8 points to C7 and C7 points to C6, and both show C6's value.
                Globals.ThisAddIn.Application.Selection.SpecialCells(XlCellType.xlCellTypeBlanks).Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"
                ' Writing the values back over themselves turns the formulas into constants.
                blanks.Value = blanks.Value
                ' Entering formulas can change a cell's format, so the captured format is put
                ' back.
                Globals.ThisAddIn.Application.Selection.NumberFormat = RawColNumberFormat
            Catch ex As Exception

            End Try
            Try

                Globals.ThisAddIn.Application.Columns("A:A").Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Turning alerts off keeps Excel's prompts from stopping the replacements. The
                ' setting is not restored.
                Globals.ThisAddIn.Application.DisplayAlerts = False

                ' xlPart replaces inside any heading cell in row 1, so
                ' "Debit10" becomes "CC_Debit0".
                Dim headRow As Excel.Range = CType(Globals.ThisAddIn.Application.Rows(1), Excel.Range)
                headRow.Replace("Category1", "Category", Excel.XlLookAt.xlPart, Excel.XlSearchOrder.xlByRows, False, , False, False)
                headRow.Replace("CostCentre1", "CostCentre", Excel.XlLookAt.xlPart, Excel.XlSearchOrder.xlByRows, False, , False, False)

                headRow.Replace("Debit1", "CC_Debit", Excel.XlLookAt.xlPart, Excel.XlSearchOrder.xlByRows, False, , False, False)
                headRow.Replace("Credit1", "CC_Credit", Excel.XlLookAt.xlPart, Excel.XlSearchOrder.xlByRows, False, , False, False)

                Globals.ThisAddIn.Application.Cells(1, 1).select()

            Catch ex As Exception

            End Try

        Next

    End Sub

    Private Sub GetNewXMLFile(XmlStr As String)
        ' to remove udf tag from xml
        Try
            Try

                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & System.Environment.UserName & "\test_Db.XML") Then File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & System.Environment.UserName & "\test_Db.XML")
            Catch ex As Exception

            End Try

            ' vbCrLf is listed first so that a CRLF pair splits as one line break and not as two.
            Dim ds As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)

            Dim linesList As New List(Of String)(ds)
            ' The loop walks backward, so RemoveAt does not shift lines that have not been checked
            ' yet.
            For counter As Integer = linesList.Count - 1 To 0 Step -1

                ' Every line containing a UDF opening or closing tag is dropped whole, together
                ' with any other content on that line.
                If linesList.Item(counter).Contains("<UDF:") Or linesList.Item(counter).Contains("</UDF:") Then
                    linesList.RemoveAt(counter)
                End If
            Next

            ' The file was deleted first, and the filtered lines now replace it.
            System.IO.File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT\" & System.Environment.UserName & "\test_Db.XML", linesList)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only zero-padded two-digit strings are matched. "1" or "13" is returned unchanged.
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

    Private Sub releaseObject1(ByVal obj As Object)
        Try
            ' The object's COM reference is released, and a collection is forced whether or not
            ' the release succeeds.
            Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

End Class
