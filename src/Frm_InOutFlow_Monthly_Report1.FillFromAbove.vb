' These are Excel add-in helpers for the monthly in/out flow report form. They tidy the active
' worksheet and the data it is built from. FillFromAbove finds the Date, LedgerName, VchType and
' VchNumber columns by their row-1 headers and fills blank cells from row 3 down with the value
' above. It then sets the date format of column A and, in column-wise mode, renames cost-centre
' headers. The other routines delete header-only columns, write a copy of an XML string without
' its UDF tag lines, turn zero-padded month numbers into short names and release COM objects. Each
' swallows its exceptions, so a failure can leave the sheet or file partly processed.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.IO
Imports System.Management
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json
Imports System.Runtime.Remoting.Messaging
Imports TaskScheduler
Imports T_CAAT.MainDashboard1

Partial Public Class Frm_InOutFlow_Monthly_Report1
    Inherits System.Windows.Forms.Form

    Private Sub TL_BlankColumn()
        Try
            Dim ColumnCount As Long
            ColumnCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            ' The loop walks right to left so that deleting a column does not shift the columns it
            ' has yet to visit.
            For J = ColumnCount To 1 Step -1
                ' A CountA of 1 together with a non-empty row-1 cell means the column holds only
                ' its header, so it is removed.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(J)) = 1 Then
                    If Not Globals.ThisAddIn.Application.ActiveSheet.cells(1, J).value Is Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(J).EntireColumn.Delete()
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                ' Any old copy is deleted first; a failure here is ignored, and WriteAllLines
                ' below replaces the file anyway.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ' vbCrLf comes first so a CRLF pair counts as one break instead of leaving empty lines
            ' between the XML lines.
            Dim lines() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)

            Dim listOfLines As New List(Of String)(lines)
            ' The loop runs backwards so RemoveAt does not skip the line after each removed one. A
            ' whole line is dropped if an opening or closing UDF tag appears anywhere in it, along
            ' with any other markup on that line.
            For i As Integer = listOfLines.Count - 1 To 0 Step -1
                If listOfLines(i).Contains("<UDF:") = True Or listOfLines(i).Contains("</UDF:") = True Then
                    listOfLines.RemoveAt(i)
                End If
            Next
            File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", listOfLines)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only the exact strings "01" to "12" are mapped. Any other input, such as "1" or "13", falls
    ''' through and is returned unchanged.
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

    Private Sub releaseObject1(ByVal obj As Object)
        Try
            Try
                ' This lowers the COM wrapper's reference count so Excel can free the object;
                ' GC.Collect in Finally runs whether or not the release worked.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
                obj = Nothing
            Catch ex As Exception
                obj = Nothing
            End Try
        Finally
            GC.Collect()
        End Try
    End Sub

    Private Sub FillFromAbove()
        STartProgressBar()
        Dim XLSheetName As String
        Dim list1 As New List(Of String)

        XLSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
        list1.Clear()
        list1.Add("Date")
        list1.Add("LedgerName")

        list1.Add("VchType")
        list1.Add("VchNumber")

        Dim hjhj As String = Nothing
        Dim cname1 As String = Nothing
        Dim ColNo1 As Integer = 0
        ' Row and column counts are read from UsedRange once, before any column changes, and they
        ' bound every fill below.
        Dim lastrow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Dim lastcolumn As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

        For e1 = 0 To list1.Count - 1
            hjhj = list1(e1).ToString
            ColNo1 = 0
            ' Both sides are stripped of everything but letters, digits and underscore before
            ' matching, so a header "Vch Number" matches "VchNumber".
            cname1 = Regex.Replace(hjhj, "[^A-Za-z0-9_]", "")

            Try
                Dim lastrowcoun5 As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                Dim rgsr1 As String = Nothing
                For ert = 1 To lastrowcoun5
                    rgsr1 = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ert).Value
                    rgsr1 = Regex.Replace(If(rgsr1, ""), "[^A-Za-z0-9_]", "")
                    If rgsr1 = cname1 Then
                        ColNo1 = ert
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
            ' If the header is not found, ColNo1 stays 0 and the column is skipped.
            If ColNo1 = 0 Then Continue For

            Dim rgcc As Range
            With Globals.ThisAddIn.Application.Worksheets(XLSheetName).Select
                rgcc = Globals.ThisAddIn.Application().Range(Globals.ThisAddIn.Application().Cells((3), (ColNo1)), Globals.ThisAddIn.Application().Cells(((lastrow)), (ColNo1)))
            End With
            rgcc.Select()
            Dim val2 As String = Nothing

            ' After rgcc is selected the active cell is its row-3 cell; that cell's number format
            ' is saved and reapplied once copied values replace the blanks.
            val2 = Globals.ThisAddIn.Application.ActiveCell.NumberFormat

            Dim val3 As String = Nothing
            Try
                ' Cells whose text is empty are cleared so SpecialCells(xlCellTypeBlanks) below
                ' sees them as blank. An empty cell gives Nothing, which VB compares as equal to
                ' "".
                For Each c As Range In rgcc
                    val3 = c.Value()
                    If val3 = "" Then
                        c.Clear()
                    End If
                Next
            Catch ex As Exception

            End Try

            Dim blankvalue As Integer = 1
            rgcc.Select()
            Try
                For Each foundCell As Range In rgcc
                    val3 = foundCell.Value()
                    If val3 = "" Then
                        ' Address returns text such as "$C$7"; splitting on "$" gives "", "C",
                        ' "7", so element 2 is the row of the first blank. If no blank is found,
                        ' blankvalue stays 1.
                        Dim ColAddress = Split(foundCell.Address(), "$")
                        blankvalue = ColAddress(2)
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
            Dim rg As Range
            With Globals.ThisAddIn.Application.Worksheets(XLSheetName).Select
                rg = Globals.ThisAddIn.Application().Range(Globals.ThisAddIn.Application().Cells((blankvalue), (ColNo1)), Globals.ThisAddIn.Application().Cells(((lastrow)), (ColNo1)))
            End With
            rg.Select()
            Try
                ' SpecialCells throws when the range has no blanks; the inner Catch then skips
                ' filling this column, and the headers are still renamed.
                Try
                    Globals.ThisAddIn.Application.Selection.SpecialCells(XlCellType.xlCellTypeBlanks).Select()

                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    ' The R1C1 formula =R[-1]C points each blank at the cell directly above. All
                    ' blanks get it at once, so a run of blanks chains back to the last filled
                    ' cell: rows 5 to 7 under a value in row 4 all show row 4's value.
                    Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"

                    With rg
                        ' Writing the range's values back onto itself turns those formulas into
                        ' fixed values.
                        .Value = .Value
                    End With
                    Globals.ThisAddIn.Application.Selection.NumberFormat = val2
                Catch ex2 As Exception
                End Try


                Globals.ThisAddIn.Application.Columns("A:A").Select()
                ' This runs for every matched column, not only Date, and it always formats column
                ' A.
                Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
                Globals.ThisAddIn.Application.Cells(1, 1).select()

                Globals.ThisAddIn.Application.DisplayAlerts = False
                If DB_DisplayResults = "Row-Wise" Then

                ElseIf DB_DisplayResults = "Column-Wise" Then
                    ' xlPart replaces the text wherever it appears in any cell of the sheet, not
                    ' only in headers. In Row-Wise mode the headers are left as they are.
                    Globals.ThisAddIn.Application.Cells.Replace("Category1", "Category", XlLookAt.xlPart, XlSearchOrder.xlByRows, False)
                    Globals.ThisAddIn.Application.Cells.Replace("CostCentre1", "CostCentre", XlLookAt.xlPart, XlSearchOrder.xlByRows, False)
                    Globals.ThisAddIn.Application.Cells.Replace("Debit1", "CC_Debit", XlLookAt.xlPart, XlSearchOrder.xlByRows, False)
                    Globals.ThisAddIn.Application.Cells.Replace("Credit1", "CC_Credit", XlLookAt.xlPart, XlSearchOrder.xlByRows, False)
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                End If

            Catch ex As Exception

            End Try

        Next

    End Sub
End Class
