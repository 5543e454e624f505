' Tidies the active Excel worksheet of the monthly income and expenditure report and prepares an
' XML file from a string. FillFromAbove finds the Date, LedgerName, VchType and VchNumber columns
' by their row-1 headers. It copies values down into the blank cells below them, and in
' Column-Wise mode it renames some headers. The other routines remove header-only columns, rewrite
' a fixed XML file without UDF lines, turn month numbers into names and release COM objects. Most
' worksheet steps swallow their errors, so a failure silently leaves part of the sheet as it was.
Imports Microsoft.Office.Interop
Imports Microsoft.VisualStudio.Tools
Imports Newtonsoft.Json.Bson
Imports WINCER_GRD
Imports System.Data.OleDb
Imports System.IO
Imports System.Net.Mail
Imports System.Text
Imports System.Xml

Partial Public Class Frm_IncomeExpenditure_Monthly
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Deletes each column whose only non-empty cell is its row-1 header; any error stops the scan
    ''' without notice.
    ''' </summary>
    Private Sub TL_BlankColumn()
        Try
            Dim count As Long
            Dim currentCell As Object

            'best code for blank only
            count = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

            ' Goes from the last used column to the first, so deleting a column cannot shift a
            ' column that has not been checked yet.
            For currentColumn = count To 1 Step -1

                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(currentColumn)) = 1 Then


                    currentCell = Globals.ThisAddIn.Application.ActiveSheet.cells(1, currentColumn)
                    If currentCell.value IsNot Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(currentColumn).EntireColumn.Delete
                    End If
                End If

            Next

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Deletes any existing test_Db.XML, drops every line that opens or closes a UDF: element and
    ''' writes the remaining lines to that path; errors while deleting are ignored, later ones are
    ''' rethrown.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try


            Try
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch Ex As Exception

            End Try


            ' vbCrLf is listed first, so a CRLF pair is taken as one break instead of two breaks
            ' with an empty line between them.
            Dim linePerLine As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim abc As List(Of String) = New List(Of String)(linePerLine)
            ' Runs backwards so that RemoveAt does not skip the line that moves into the removed
            ' slot.
            For i = abc.Count - 1 To 0 Step -1
                If (abc(i).Contains("<UDF:") Or abc(i).Contains("</UDF:")) Then
                    abc.RemoveAt(i)
                End If
            Next
            File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", abc)

        Catch ex As Exception
            Throw
        End Try
    End Sub


    Private Function getMonthName(Num As String) As String
        Try

            If Num = "01" Then
                getMonthName = "Jan"
                Exit Function

            ElseIf Num = "02" Then
                getMonthName = "Feb"
                Exit Function



            ElseIf Num = "03" Then
                getMonthName = "Mar"
                Exit Function


            ElseIf Num = "04" Then
                getMonthName = "Apr"
                Exit Function


            ElseIf Num = "05" Then
                getMonthName = "May"
                Exit Function


            ElseIf Num = "06" Then
                getMonthName = "Jun"
                Exit Function

            ElseIf Num = "07" Then
                getMonthName = "Jul"
                Exit Function

            ElseIf Num = "08" Then
                getMonthName = "Aug"
                Exit Function


            ElseIf Num = "09" Then
                getMonthName = "Sep"
                Exit Function


            ElseIf Num = "10" Then
                getMonthName = "Oct"
                Exit Function

            ElseIf Num = "11" Then
                getMonthName = "Nov"
                Exit Function

            ElseIf Num = "12" Then
                getMonthName = "Dec"
                Exit Function
            End If

        Catch ex As Exception

        End Try
        getMonthName = Num
        Exit Function
    End Function

    ''' <summary>
    ''' obj is ByVal, so setting it to Nothing clears only the local copy; the caller's variable
    ''' still refers to the released object.
    ''' </summary>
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

    ''' <summary>
    ''' For each key column it captures the number format, clears cells that read as empty, and
    ''' fills every blank from the first blank down with the value above it.
    ''' </summary>
    Private Sub FillFromAbove()

        Call STartProgressBar()

        Dim listA As New List(Of String)
        Dim HeaderStr, currentColName As String
        Dim SheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        Dim columnToBeFilled As Integer = 0

        listA.Clear()

        listA.Add("Date")
        listA.Add("LedgerName")
        listA.Add("VchType")
        listA.Add("VchNumber")

        HeaderStr = Nothing
        currentColName = Nothing
        ' The row count is read once, before any column is changed, and serves as the last row for
        ' all four columns.
        Dim rowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count '----- total rows
        Dim columnCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count '----- total columns

        For k = 0 To listA.Count - 1

            HeaderStr = listA.Item(k).ToString
            ' Both this name and each row-1 header lose everything except letters, digits and
            ' underscores, so a header like "Ledger Name" matches "LedgerName".
            currentColName = System.Text.RegularExpressions.Regex.Replace(HeaderStr, "[^A-Za-z0-9_]", "")


            Try
                Dim currentCell As Object


                Dim columnCount1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                Dim currentColumnColName As String = Nothing
                columnToBeFilled = 0
                For currentColumn = 1 To columnCount1
                    currentCell = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, currentColumn)
                    currentColumnColName = Convert.ToString(currentCell.Value)
                    currentColumnColName = System.Text.RegularExpressions.Regex.Replace(currentColumnColName, "[^A-Za-z0-9_]", "")
                    If currentColumnColName = currentColName Then
                        columnToBeFilled = currentColumn
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try

            If columnToBeFilled = 0 Then Continue For

            Globals.ThisAddIn.Application.Worksheets(SheetName).Select()
            ' The range starts at row 3, so row 2 is the earliest row a blank can copy from.
            Dim fillRange As Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, columnToBeFilled), Globals.ThisAddIn.Application.Cells(rowCount, columnToBeFilled))
            fillRange.Select()

            Dim Format As String
            Format = Globals.ThisAddIn.Application.ActiveCell.NumberFormat
            Dim result2 As String = Nothing

            Try
                ' An empty cell gives Nothing, which VB treats as equal to ""; such cells are
                ' cleared so SpecialCells counts them as blank. Clear also removes their
                ' formatting.
                For Each r As Excel.Range In fillRange
                    result2 = r.Value
                    If result2 = "" Then
                        r.Clear()
                    End If
                Next
            Catch ex As Exception

            End Try

            Dim DefRow As Integer = 1
            fillRange.Select()

            Try
                For Each X As Excel.Range In fillRange
                    result2 = X.Value
                    If result2 = "" Then
                        ' An address such as "$C$7" splits on "$" into "", "C" and "7", so item 2
                        ' is the row number. If no blank is found, DefRow stays 1.
                        DefRow = Split(X.Address, "$")(2)
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try

            '=====================

            Globals.ThisAddIn.Application.Worksheets(SheetName).Select()
            Dim blankRange As Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(DefRow, columnToBeFilled), Globals.ThisAddIn.Application.Cells(rowCount, columnToBeFilled))
            blankRange.Select()

            Try
                ' SpecialCells raises an error when the range has no blanks; the Catch then skips
                ' all remaining steps for this column.
                Globals.ThisAddIn.Application.Selection.SpecialCells(Excel.XlCellType.xlCellTypeBlanks).Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                ' Each blank gets a formula that points to the cell above it, so consecutive
                ' blanks chain. For example, blanks in rows 7 and 8 both take row 6's value.
                Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"
                With blankRange
                    ' Turns the formulas into fixed values, so the filled cells no longer depend
                    ' on the cells above them.
                    .Value = .Value
                End With

                Globals.ThisAddIn.Application.Selection.NumberFormat = Format

                Globals.ThisAddIn.Application.Columns("A:A").Select()
                ' Column A is formatted as dates whichever column is being filled.
                Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"

                Globals.ThisAddIn.Application.Cells(1, 1).select()

                Globals.ThisAddIn.Application.DisplayAlerts = False


                If DB_DisplayResults = "Row-Wise" Then
                Else

                    If DB_DisplayResults = "Column-Wise" Then

                        ' xlPart replaces the text anywhere inside any cell of the sheet, so a
                        ' cell reading "Debit12" becomes "CC_Debit2". The replacements run again
                        ' for each filled column, but the new names no longer contain the search
                        ' text.
                        Globals.ThisAddIn.Application.Cells.Replace("Category1", "Category", Excel.XlLookAt.xlPart, Excel.XlSearchOrder.xlByRows, False, , False, False)
                        Globals.ThisAddIn.Application.Cells.Replace("CostCentre1", "CostCentre", Excel.XlLookAt.xlPart, Excel.XlSearchOrder.xlByRows, False, , False, False)
                        Globals.ThisAddIn.Application.Cells.Replace("Debit1", "CC_Debit", Excel.XlLookAt.xlPart, Excel.XlSearchOrder.xlByRows, False, , False, False)
                        Globals.ThisAddIn.Application.Cells.Replace("Credit1", "CC_Credit", Excel.XlLookAt.xlPart, Excel.XlSearchOrder.xlByRows, False, , False, False)

                        Globals.ThisAddIn.Application.Cells(1, 1).select()
                    End If

                End If

            Catch ex As Exception

            End Try
        Next
    End Sub


End Class
