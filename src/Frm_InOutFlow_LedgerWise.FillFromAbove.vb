' Reshapes an exported ledger table on the active Excel sheet and prepares an XML file for later
' use. FillFromAbove finds the Date, LedgerName, VchType and VchNumber columns by their headers,
' turns empty-looking cells into true blanks and fills each blank with the value above it. In
' Column-Wise display mode it then renames some header text. TL_BlankColumn deletes columns that
' carry only a header, GetNewXMLFile writes an XML string without its UDF lines to test_Db.XML,
' getMonthName maps month numbers to short names and releaseObject1 releases a COM object. Every
' sheet step goes through Globals.ThisAddIn.Application and the active sheet, and errors are
' caught and dropped, so a failure ends only its own Try block.
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Xml
Imports System.Text
Imports System.IO
Imports Microsoft.Office.Interop.Excel
Imports PRISAREX_GRD.GRD
Imports PRISAREX_PF.PF
Imports System.Collections.Generic
Partial Public Class Frm_InOutFlow_LedgerWise
    Inherits System.Windows.Forms.Form

    'removes columns that hold a single filled cell
    Private Sub TL_BlankColumn()
        Try
            Dim vCount As Long
            vCount = CLng(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count)
            ' Walks from the rightmost used column leftward so that deleting a column does not
            ' shift columns still to be checked. A column qualifies only when its one filled cell
            ' is the row 1 header, and any error ends the pass silently.
            For i As Long = vCount To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 1 Then
                    If Not Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).value Is Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                ' The old file is deleted inside its own Try, so a failed delete still lets the
                ' new file be written.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath + "\PRISAREX\" & "T_CAAT\" & "test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath + "\PRISAREX\" & "T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' vbCrLf comes before vbCr and vbLf in the separator list, so a Windows line break
            ' counts as one separator and does not leave an empty line between two pieces.
            Dim separators() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim lines As List(Of String) = New List(Of String)(separators)

            ' Runs backwards so that RemoveAt does not shift lines not yet checked. Any line
            ' holding an opening or closing UDF tag is dropped whole, together with anything else
            ' on that line.
            For i As Integer = lines.Count - 1 To 0 Step -1
                If lines(i).Contains("<UDF:") Or lines(i).Contains("</UDF:") Then
                    lines.RemoveAt(i)
                End If
            Next

            System.IO.File.WriteAllLines(GlobalVariable1.pfFolderPath + "\PRISAREX\" & "T_CAAT\" & "test_Db.XML", lines)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Maps only the exact two-digit strings 01 to 12. Any other input, such as 1 or 13, falls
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
            ' ReleaseComObject lowers the runtime wrapper's reference count, and the GC.Collect in
            ' Finally runs whether or not the release throws.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub


    ''' <summary>
    ''' For each of the four key columns, fills blanks from row 3 downward so that every row carries
    ''' the value of the last filled cell above it.
    ''' </summary>
    Private Sub FillFromAbove()
        GlobalVariable1.STartProgressBar()
        Dim ls As New List(Of String)
        Dim sheet_name As String
        sheet_name = Globals.ThisAddIn.Application.ActiveSheet.Name
        ls.Clear()
        ls.Add("Date")
        ls.Add("LedgerName")
        ls.Add("VchType")
        ls.Add("VchNumber")

        Dim rngString As String = Nothing
        Dim colString As String = Nothing


        Dim rowPosition As Integer = 0
        Dim rowcnt, colcnt As Integer
        ' The row and column counts are read once before the loop and bound the range built for
        ' every column.
        rowcnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        colcnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
        For c As Integer = 0 To ls.Count - 1
            rowPosition = 0
            rngString = ls(c).ToString
            ' Names and headers are compared after removing every character outside letters,
            ' digits and underscore, so a header such as Vch Type or Ledger-Name still matches.
            colString = System.Text.RegularExpressions.Regex.Replace(rngString, "[^A-Za-z0-9_]", "")
            Try
                Dim ccnt As Integer
                ccnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                Dim cellString As String = Nothing
                For k As Integer = 1 To ccnt
                    cellString = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, k).Value
                    cellString = System.Text.RegularExpressions.Regex.Replace(If(cellString, ""), "[^A-Za-z0-9_]", "")
                    If cellString = colString Then
                        ' rowPosition holds a column index. It stays 0 when no header matches, and
                        ' that name is then skipped.
                        rowPosition = k
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try
            If rowPosition = 0 Then Continue For

            ' Application.Range and Cells act on the active sheet, so the sheet captured at the
            ' start is selected again before each range is built.
            Globals.ThisAddIn.Application.Worksheets(sheet_name).Select()
            Dim Blank As Excel.Range
            Blank = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, rowPosition), Globals.ThisAddIn.Application.Cells(rowcnt, rowPosition))
            Blank.Select()
            Dim TYPE_ As String
            TYPE_ = Nothing
            ' After Blank.Select the active cell is the row 3 cell, so its number format is saved
            ' here and later restored on the cells that get cleared and refilled.
            TYPE_ = CStr(Globals.ThisAddIn.Application.ActiveCell.NumberFormat)
            Dim str As String = Nothing
            Try
                For Each cell As Excel.Range In Blank
                    str = cell.Value
                    ' A Nothing value read into a String compares equal to an empty string, so
                    ' truly empty cells and cells showing an empty string are both cleared of
                    ' contents and formats, which makes them real blanks for SpecialCells.
                    If str = "" Then
                        cell.Clear()
                    End If
                Next
            Catch ex As Exception
            End Try

            Dim start_cell As Integer
            start_cell = 1
            Blank.Select()
            Try
                For Each cell As Excel.Range In Blank
                    str = cell.Value
                    If str = "" Then
                        ' cell.Address has the form $C$7, so splitting on $ gives an empty string,
                        ' C and 7, and index 2 is the row number. If no blank cell is found,
                        ' start_cell stays 1.
                        start_cell = Split(cell.Address, "$")(2)
                        Exit For
                    End If

                Next
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.Worksheets(sheet_name).Select()
            Dim sourcerange As Excel.Range
            sourcerange = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(start_cell, rowPosition), Globals.ThisAddIn.Application.Cells(rowcnt, rowPosition))
            sourcerange.Select()
            Try
                ' If the range has no blank cells, SpecialCells raises an error and the inner
                ' Catch skips the fill of this column; the renames still run.
                Try
                    Globals.ThisAddIn.Application.Selection.SpecialCells(XlCellType.xlCellTypeBlanks).Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    ' One formula goes into all the blanks at once, and each copy points at the
                    ' cell above. A run of blanks therefore chains back to the last filled value:
                    ' with C5 holding Sales and C6 and C7 blank, both C6 and C7 show Sales.
                    Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"
                    ' Assigning Value to itself turns the fill formulas into fixed values from
                    ' start_cell down. After that, the saved number format is put back on the
                    ' filled cells.
                    sourcerange.Value = sourcerange.Value
                    Globals.ThisAddIn.Application.Selection.NumberFormat = TYPE_
                Catch ex2 As Exception
                End Try
                ' Column A gets a date format on every pass that finds a column, whichever column
                ' was filled.
                Globals.ThisAddIn.Application.Columns("A:A").Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Row-Wise mode leaves the headers unchanged, and only Column-Wise renames them.
                If GlobalVariable1.DB_DisplayResults = "Row-Wise" Then
                ElseIf GlobalVariable1.DB_DisplayResults = "Column-Wise" Then
                    ' xlPart replaces substrings in every cell of the header row, so a header
                    ' "Debit10" would become "CC_Debit0". These renames run once for each of the
                    ' four names, and later passes find nothing left to change.
                    Globals.ThisAddIn.Application.Range("1:1").Replace(What:="Category1", Replacement:="Category",
                                LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows,
                                MatchCase:=False, SearchFormat:=False,
                                ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Range("1:1").Replace(What:="CostCentre1", Replacement:="CostCentre",
                                LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows,
                                MatchCase:=False, SearchFormat:=False,
                                ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Range("1:1").Replace(What:="Debit1", Replacement:="CC_Debit",
                                LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows,
                                MatchCase:=False, SearchFormat:=False,
                                ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Range("1:1").Replace(What:="Credit1", Replacement:="CC_Credit",
                                          LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows,
                                          MatchCase:=False, SearchFormat:=False,
                                          ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                End If
            Catch ex As Exception

            End Try


        Next
    End Sub


End Class
