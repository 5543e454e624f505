' Tidies data on the active Excel sheet and in an XML text. FillFromAbove finds the Date,
' LedgerName, VchType and VchNumber columns by their row-1 headers and copies each value down into
' the blank cells under it. TL_BlankColumn deletes columns that hold only a header, and
' GetNewXMLFile writes the XML without its UDF lines to a fixed file. getMonthName and
' releaseObject1 are small helpers. Most steps sit in empty Catch blocks, so a failure leaves the
' sheet or file partly processed and the caller gets no signal.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices.Marshal
Imports WINCER_PF
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports WINCER_GRD
Imports System.Linq
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Text
Imports System.Data.Common
Imports System.Windows.Forms.DataVisualization


Partial Public Class Frm_InFlowOutFlow_Statement
    Inherits System.Windows.Forms.Form

#Region "TallyXMLImport"

    ''' <summary>
    ''' Deletes every column whose only non-empty cell is its row-1 header.
    ''' </summary>
    Private Sub TL_BlankColumn()
        Try
            Dim Excelcolumnscount As Long
            Excelcolumnscount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            ' The loop walks from the last column down to the first, so deleting a column never
            ' shifts a column that has not been checked yet.
            For intColIndex As Long = Excelcolumnscount To 1 Step -1
                ' CountA = 1 means the column has exactly one filled cell, and the next check
                ' makes sure that cell is the header.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(intColIndex)) = 1 Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, intColIndex).value IsNot Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(intColIndex).EntireColumn.Delete()
                    Else
                        Continue For
                    End If

                End If
            Next

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Any existing test_Db.XML is deleted first, in its own Try, so a file that cannot be deleted
    ''' does not stop the new write.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                If File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Dim vstrs As String()
            ' At each position the separators are tried in the order given, so a CRLF pair counts
            ' as one break and does not produce an extra empty line.
            vstrs = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim strList As New List(Of String)(vstrs)

            '//Cleaning Up The XML
            For j As Integer = strList.Count - 1 To 0 Step -1
                ' Any line holding a UDF open or close tag is dropped whole, together with any
                ' other text on that line. The loop runs backwards so that RemoveAt never skips
                ' the next entry.
                If (strList(j).Contains("<UDF:") = True Or strList(j).Contains("</UDF:") = True) Then
                    strList.RemoveAt(j)
                End If
            Next

            File.WriteAllLines(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", strList)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The match is an exact string match on two digits: "03" gives "Mar", but "3" or "13" is
    ''' returned unchanged.
    ''' </summary>
    Private Function getMonthName(Num As String) As String
        Try
            If (Num = "01") Then
                Return "Jan"
            ElseIf (Num = "02") Then
                Return "Feb"
            ElseIf (Num = "03") Then
                Return "Mar"
            ElseIf (Num = "04") Then
                Return "Apr"
            ElseIf (Num = "05") Then
                Return "May"
            ElseIf (Num = "06") Then
                Return "Jun"
            ElseIf (Num = "07") Then
                Return "Jul"
            ElseIf (Num = "08") Then
                Return "Aug"
            ElseIf (Num = "09") Then
                Return "Sep"
            ElseIf (Num = "10") Then
                Return "Oct"
            ElseIf (Num = "11") Then
                Return "Nov"
            ElseIf (Num = "12") Then
                Return "Dec"
            End If
        Catch ex As Exception
        End Try
        Return Num
    End Function
    ''' <summary>
    ''' Releases the COM wrapper behind obj. GC.Collect runs in Finally, so it happens whether the
    ''' release succeeds or fails.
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

#End Region


    Private Sub FillFromAbove()
        GlobalVariable1.STartProgressBar()
        Dim tempList As New List(Of String)
        Dim str4 As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        tempList.Clear()
        tempList.Add("Date")
        tempList.Add("LedgerName")
        tempList.Add("VchType")
        tempList.Add("VchNumber")
        Dim HeaderText As String = Nothing
        Dim HeaderText_Remove As String = Nothing
        Dim FromRowStart As Integer = 0
        Dim RowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Dim ColumnCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

        For T As Integer = 0 To tempList.Count - 1

            HeaderText = tempList.Item(T).ToString
            ' Header names are compared with every character except letters, digits and underscore
            ' removed, so "Vch Type" in the sheet matches "VchType".
            HeaderText_Remove = System.Text.RegularExpressions.Regex.Replace(HeaderText, "[^A-Za-z0-9_]", "")
            Dim ColumnCountNew As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            Dim Cell_RemoveValue As String = Nothing
            Try
                ' FromRowStart actually holds a column index: the first column in row 1 whose
                ' cleaned header matches.
                For i As Integer = 1 To ColumnCountNew  'Take for loop upto last column in excel file
                    Dim HeaderCell As Object = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i)
                    Cell_RemoveValue = HeaderCell.Value
                    ' An empty header cell gives Nothing, which is read as "" so the search goes on.
                    Cell_RemoveValue = System.Text.RegularExpressions.Regex.Replace(If(Cell_RemoveValue, ""), "[^A-Za-z0-9_]", "")
                    If Cell_RemoveValue = HeaderText_Remove Then
                        FromRowStart = i
                        Exit For
                    End If
                Next
            Catch

            End Try
            ' FromRowStart keeps its value from one pass to the next, so this line skips a pass
            ' only while no header has matched yet.
            If FromRowStart = 0 Then Continue For

            Dim se As Object = Globals.ThisAddIn.Application.Worksheets(str4).Select
            ' Data is taken to start in row 3. Rows 1 and 2 are outside rg.
            Dim rg As Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, FromRowStart), Globals.ThisAddIn.Application.Cells(RowCount, FromRowStart))
            se = Nothing
            rg.Select()

            Dim NumberFormat As String = Nothing
            ' After rg.Select the active cell is the top cell of rg (row 3), so its number format
            ' is kept to restore on the filled cells later.
            NumberFormat = Globals.ThisAddIn.Application.ActiveCell.NumberFormat

            Dim Value As String = Nothing
            Try
                ' A cell whose value reads as "" (empty, or holding an empty string) is cleared.
                ' This makes it a true blank that SpecialCells can find.
                For Each C As Excel.Range In rg
                    Value = C.Value
                    If Value = "" Then
                        C.Clear()
                    End If
                Next
            Catch
            End Try
            Dim ToRowStart As Integer = 1
            rg.Select()
            Try
                For Each C As Excel.Range In rg
                    Value = C.Value
                    If Value = "" Then
                        ' C.Address has the form "$B$7". Splitting on "$" gives "", "B", "7", so
                        ' item 2 is the row number.
                        ToRowStart = Split(C.Address, "$")(2)
                        Exit For
                    End If
                Next
            Catch
            End Try


            Dim s As Object = Globals.ThisAddIn.Application.Worksheets(str4).Select
            ' The fill runs from the first blank row to the last used row. If no blank was found,
            ' ToRowStart stays 1 and rg1 takes in rows 1 and 2 as well.
            Dim rg1 As Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(ToRowStart, FromRowStart), Globals.ThisAddIn.Application.Cells(RowCount, FromRowStart))
            s = Nothing
            rg1.Select()
            Try
                ' SpecialCells raises an error when there are no blanks. The Catch then skips
                ' every later step of this pass, including the header renames.
                Globals.ThisAddIn.Application.Selection.SpecialCells(Excel.XlCellType.xlCellTypeBlanks).Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                ' Each blank gets a formula pointing at the cell above it. A run of blanks
                ' therefore chains back up to the last filled cell, for example B5 to B7 all show
                ' B4.
                Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"
                ' Writing the values back over themselves turns the formulas into fixed values.
                rg1.Value = rg1.Value

                Globals.ThisAddIn.Application.Selection.NumberFormat = NumberFormat
                Globals.ThisAddIn.Application.Columns("A:A").Select()
                ' Column A gets a date format on every pass, whichever column was filled.
                Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False


                If (GlobalVariable1.DB_DisplayResults = "Row-Wise") Then

                ElseIf (GlobalVariable1.DB_DisplayResults = "Column-Wise") Then
                    ' The renames cover the whole sheet and match parts of cells, so a cell
                    ' "Category10" would become "Category0". They run again on each pass that gets
                    ' this far.
                    Globals.ThisAddIn.Application.Cells.Replace("Category1", "Category", Excel.XlLookAt.xlPart, Excel.XlSearchOrder.xlByRows, False, , False, False)
                    Globals.ThisAddIn.Application.Cells.Replace("CostCentre1", "CostCentre", Excel.XlLookAt.xlPart, Excel.XlSearchOrder.xlByRows, False, , False, False)
                    Globals.ThisAddIn.Application.Cells.Replace("Debit1", "CC_Debit", Excel.XlLookAt.xlPart, Excel.XlSearchOrder.xlByRows, False, , False, False)
                    Globals.ThisAddIn.Application.Cells.Replace("Credit1", "CC_Credit", Excel.XlLookAt.xlPart, Excel.XlSearchOrder.xlByRows, False, , False, False)
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                End If

            Catch ex As Exception
            End Try
        Next
    End Sub
End Class
