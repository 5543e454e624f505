' Prepares data on the active Excel worksheet through the add-in's Application object, and writes
' an XML file. FillFromAbove finds the Date, LedgerName, VchType and VchNumber columns by their
' headers and copies values down into the blank cells below them. TL_BlankColumn deletes columns
' that hold only a header, and GetNewXMLFile saves a text with its UDF tag lines removed.
' getMonthName turns two-digit month numbers into short names, and releaseObject1 frees COM
' references. Most steps sit in Try blocks with empty Catch clauses, so a failure stops that step
' quietly and can leave the sheet or file half-done.
Imports System.Data.OleDb
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports System.Xml
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Office.Core.MsoEncoding
Imports PRISAREX_PF
Partial Public Class Frm_IncomeExpenditure
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Deletes every column in the used range whose only non-empty cell is a filled row-1 header,
    ''' such as a column with just a title in row 1. Walking from the last column down to 1 keeps
    ''' the indices still to visit valid after each deletion shifts the columns to its right one
    ''' place left.
    ''' </summary>
    Private Sub TL_BlankColumn()
        Try
            Dim column As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            For index As Long = column To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(index)) = 1 Then
                    If Not Globals.ThisAddIn.Application.ActiveSheet.cells(1, index).value Is Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(index).EntireColumn.Delete()
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Deletes any earlier test_Db.XML under pfFolderPath, then writes XmlStr back out line by
    ''' line, leaving out each line that contains an opening or closing UDF: tag. The whole line
    ''' goes, along with any other text on it. A failed delete is ignored and the write is still
    ''' tried.
    ''' </summary>
    Private Sub GetNewXMLFile(XmlStr As String)
        Dim strIn() As String
        Try
            Try
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            ' vbCrLf is listed first so a CR LF pair counts as one break rather than leaving an
            ' empty line between the CR and the LF.
            strIn = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim MyList As List(Of String) = New List(Of String)(strIn)
            ' Indexing backwards means RemoveAt never shifts an item that has not been checked
            ' yet.
            For i As Integer = (MyList.Count - 1) To 0 Step -1
                ' Remove matched item.
                If (MyList.Item(i).Contains("<UDF:") Or MyList.Item(i).Contains("</UDF:")) Then
                    MyList.RemoveAt(i)
                End If
            Next
            File.WriteAllLines(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", MyList)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Maps exactly "01" to "12" onto "Jan" to "Dec"; anything else, such as "1" or "13", comes
    ''' back unchanged.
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

    ''' <summary>
    ''' Releases the COM reference and then forces a garbage collection in Finally, whether or not
    ''' the release succeeded.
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

    ''' <summary>
    ''' For each heading, finds its column in row 1 and fills the blank cells from row 3 down with
    ''' the value above them. Headings are compared after stripping everything except letters,
    ''' digits and underscores, so a header "Vch Type" matches "VchType". TotalRows is read once,
    ''' before the loop.
    ''' </summary>
    Private Sub FillFromAbove()
        GlobalVariable1.STartProgressBar()
        Dim List As New List(Of String)
        Dim SheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        List.Clear()
        List.Add("Date")
        List.Add("LedgerName")
        List.Add("VchType")
        List.Add("VchNumber")
        Dim HeadingName As String = Nothing
        Dim IRData As String = Nothing
        Dim srNo As Integer = 0
        Dim TotalRows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Dim TotalCol As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
        For kb As Integer = 0 To List.Count - 1
            HeadingName = List(kb).ToString
            IRData = Regex.Replace(HeadingName, "[^A-Za-z0-9_]", "")
            Dim ID As Integer
            srNo = 0
            Try
                ID = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                Dim cell As String = Nothing
                For J As Integer = 1 To ID
                    cell = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, J).Value
                    ' An empty header cell gives Nothing, which is read as "" so the search goes on.
                    cell = Regex.Replace(If(cell, ""), "[^A-Za-z0-9_]", "")
                    If cell = IRData Then
                        srNo = J
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try
            ' A heading that is not on the sheet is skipped.
            If srNo = 0 Then Continue For
            Globals.ThisAddIn.Application.Worksheets(SheetName).Select()
            ' Data starts at row 3; rows 1 and 2 are never filled.
            Dim sourceRng As Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, srNo), Globals.ThisAddIn.Application.Cells(TotalRows, srNo))
            sourceRng.Select()
            Dim HeaderDateFormat As String = Nothing
            ' After the Select, the active cell is the top cell of the range (row 3), so its
            ' number format is the one the filled cells receive later.
            HeaderDateFormat = Globals.ThisAddIn.Application.ActiveCell.NumberFormat
            Dim VchVal As String = Nothing
            Try
                ' Cells whose value reads as "", including formulas that return "", are cleared so
                ' that SpecialCells below treats them as true blanks.
                For Each c As Excel.Range In sourceRng
                    VchVal = c.Value
                    If (VchVal = "") Then
                        c.Clear()
                    End If
                Next
            Catch ex As Exception
            End Try
            Dim srNo1 As Integer = 1
            sourceRng.Select()
            Try
                For Each c As Excel.Range In sourceRng
                    VchVal = c.Value
                    If (VchVal = "") Then
                        ' An address such as "$C$7" splits into "", "C" and "7", so item 2 gives
                        ' row 7. If no blank is found, srNo1 stays 1.
                        srNo1 = Split(c.Address, "$")(2)
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.Worksheets(SheetName).Select()
            Dim sourceRng1 As Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(srNo1, srNo), Globals.ThisAddIn.Application.Cells(TotalRows, srNo))
            sourceRng1.Select()
            Try
                ' SpecialCells raises an error when the range holds no blanks; the Catch then
                ' skips the rest of this block for that heading, including the replacements.
                Globals.ThisAddIn.Application.Selection.SpecialCells(Excel.XlCellType.xlCellTypeBlanks).Select
                Globals.ThisAddIn.Application.Selection.ClearContents()
                ' Each blank gets a formula pointing at the cell above, so a run of blanks chains:
                ' with "Sales" in row 7, rows 8 and 9 both show "Sales".
                Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"
                ' Writing the values back replaces the formulas with constants, so the filled
                ' cells no longer depend on the cells above them.
                sourceRng1.Value = sourceRng1.Value
                Globals.ThisAddIn.Application.Selection.NumberFormat = HeaderDateFormat
                Globals.ThisAddIn.Application.Columns("A:A").Select
                ' Column A is set to m/d/yyyy on every pass, whichever heading is being filled.
                Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' "Row-Wise" leaves the sheet as it is; "Column-Wise" rewrites the suffixed names
                ' across all cells.
                If GlobalVariable1.DB_DisplayResults = "Row-Wise" Then
                ElseIf GlobalVariable1.DB_DisplayResults = "Column-Wise" Then
                    ' xlPart replaces the text wherever it appears inside any cell of the sheet.
                    ' After the first pass these strings are gone, so the repeats for later
                    ' headings change nothing.
                    Globals.ThisAddIn.Application.Cells.Replace("Category1", "Category", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Cells.Replace("CostCentre1", "CostCentre", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Cells.Replace("Debit1", "CC_Debit", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Cells.Replace("Credit1", "CC_Credit", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                End If
            Catch ex As Exception
            End Try
        Next
    End Sub

End Class
