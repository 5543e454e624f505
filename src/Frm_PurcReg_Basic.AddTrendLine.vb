' Builds a trend sheet from the active worksheet. Rows are grouped into runs of equal key values,
' and each run's numbers from one value column are copied, transposed, into a single row of a new
' sheet placed right after the source. Settings read from GlobalVariable1 choose several things:
' the key and value columns (matched by header text), Summary or Details grouping, an optional
' percent-spread filter, and whether the rows get sparklines or a line chart. While copying, the
' value column is pasted over itself as values, and its formulas are written back afterwards on
' both the normal and the error path. Screen updating and alerts are switched off at the start and
' back on at every exit.
Imports System
Imports System.Drawing
Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.DataTableExtensions
Imports System.Data.ConnectionState
Imports System.Data.CommandType
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports System.Resources
Imports System.Math
Imports System.Net.Mail

Partial Public Class Frm_PurcReg_Basic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the trend output for the active sheet and then closes the form. It expects headers in
    ''' row 1 and data from row 2, with rows already ordered so that equal keys sit next to each
    ''' other. Grouping only looks at the next row, so a key that reappears further down starts a
    ''' new output row.
    ''' </summary>
    Protected Sub AddTrendLine()
        ' savedRange and savedFormulas live outside the Try so the Catch can put the main column's
        ' formulas back if anything fails after they were captured.
        Dim savedRange As Excel.Range = Nothing
        Dim savedFormulas As Object = Nothing
        Try

            ' Turning off screen updating and alerts hides the many Select and Activate calls
            ' below; each exit path sets both back to True.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Dim Col_VType As String = ""
            ' If reading the first element of DB_Trendline9 fails, Col_VType stays empty. Details
            ' mode then groups by one key instead of two, and the base-column lookup below is
            ' skipped.
            Try
                Col_VType = GlobalVariable1.DB_Trendline9(0).ToString
            Catch ex As Exception
            End Try

            ' StrSheet names the source sheet for the rest of the method. It must be read before
            ' the Add below, because the added sheet becomes the active one.
            Dim StrSheet As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)
            ' The row and column counts of the used range bound the header scan and the row loops.
            ' They assume the used range starts at A1; otherwise the last rows or columns are not
            ' visited.
            Dim intRow As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)
            Dim intCol As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count)

            ' Column indexes found by header match. Each stays 0 if its header is missing, and a
            ' column of 0 passed to Cells makes Excel throw, which the outer Catch then reports.
            Dim iColCount As Integer = 0
            Dim iColCountMain As Integer = 0
            Dim iColCountBase As Integer = 0

            Dim iColCountVId As Integer = 0

            ' Adds the output sheet directly after the source sheet; Excel makes the added sheet
            ' active, which the rename below relies on.
            Globals.ThisAddIn.Application.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveSheet)

            Dim TrendlineSheetName As String = ""
            ' The name comes from ListOfSheetNames applied to the "TL_" prefix plus the source
            ' sheet name.
            TrendlineSheetName = GlobalVariable1.ListOfSheetNames("TL_" & StrSheet)

            ' If Excel rejects the name, for example because it is already in use or too long, the
            ' sheet keeps the default name it was given.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = TrendlineSheetName
            Catch ex As Exception
            End Try

            ' Reading the name back gives the real name whether or not the rename worked, so all
            ' later references to the output sheet go through StrSheetnew.
            Dim StrSheetnew As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)

            Dim strNewColumn As String = ""
            Dim strNewColumnValueType As String = ""
            Dim strNewColumnbase As String = ""
            Dim strNewColumnbaseName As String = ""
            ' Scans row 1 of the source for the three header texts. When a header occurs twice,
            ' the right-most match wins because later columns overwrite the index.
            For y As Integer = 1 To intCol ' Columns

                ' iColCount and iColCountVId get the same column: Summary mode reads the key
                ' through iColCountVId, Details mode through iColCount.
                If GlobalVariable1.DB_Trendline5 = Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(1, y).Value Then
                    iColCount = y
                    iColCountVId = y
                    ' The column letter is taken from the cell address: "$C$1" split on "$" gives
                    ' "", "C", "1", so element 1 is "C".
                    strNewColumn = Split(Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(1, y).Address, "$")(1)
                End If

                If GlobalVariable1.DB_Trendline7 = Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(1, y).Value Then
                    iColCountMain = y
                    ' strNewColumnValueType is the letter of the value column, used below to
                    ' select and freeze that whole column.
                    strNewColumnValueType = Split(Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(1, y).Address, "$")(1)
                End If

                ' The base column is looked up only when Col_VType holds a header text; in Details
                ' mode its values become the outer grouping key.
                If Not (Col_VType = "") Then
                    If Col_VType = Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(1, y).Value Then
                        iColCountBase = y
                        strNewColumnbase = Split(Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(1, y).Address, "$")(1)
                    End If
                End If

                Try
                Catch ex As Exception
                End Try

            Next

            ' Returns to the source sheet so that UsedRange and the column Select below act on it
            ' rather than on the new sheet.
            Globals.ThisAddIn.Application.Worksheets(StrSheet).Activate()

            Dim RngActive As Excel.Range
            RngActive = Globals.ThisAddIn.Application.ActiveSheet.UsedRange

            Try
                ' The main column is pasted onto itself as values, so later copies to the trend
                ' sheet carry numbers rather than formulas that would point elsewhere. Its
                ' formulas are put back afterwards. If the header was not found, the column
                ' letter is empty and the Try skips this step.
                savedRange = Globals.ThisAddIn.Application.Intersect(RngActive, Globals.ThisAddIn.Application.Worksheets(StrSheet).Columns(strNewColumnValueType & ":" & strNewColumnValueType))
                ' The formulas are captured before the values paste overwrites them; they are
                ' written back into the same cells after the loops and in the Catch.
                If savedRange IsNot Nothing Then savedFormulas = savedRange.Formula
                Globals.ThisAddIn.Application.Worksheets(StrSheet).Columns(strNewColumnValueType & ":" & strNewColumnValueType).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.Worksheets(StrSheet).Columns(strNewColumnValueType & ":" & strNewColumnValueType).Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues,
                                                                  Operation:=Excel.Constants.xlNone,
                                                                  SkipBlanks:=False,
                                                                  Transpose:=False)
            Catch ex As Exception
            End Try

            Dim RangeString As String = RngActive.Address(, , Excel.XlReferenceStyle.xlA1).ToString
            RangeString = RangeString.Replace("$", "")

            Dim TLFormulaAdaanced As String = ""

            ' trendlineRow and selValue2 hold the row numbers and main-column values of the group
            ' being collected; both are cleared each time a group is closed.
            Dim trendlineRow As New List(Of Integer)
            Dim selValue2 As New List(Of Double)
            ' iLastRow counts rows written to the output sheet. It starts at 0 so the first group
            ' lands on row 1.
            Dim iLastRow As Integer = 0
            Dim VarValue As Double = 0.0
            ' DB_Trendline21 picks the grouping mode. Any value other than "Summary" or "Details"
            ' writes nothing, which leads to the no-records message further down.
            If GlobalVariable1.DB_Trendline21 = "Summary" Then

                ' Each row is compared with the row below it. For the last row that is the first
                ' row past the used range, which is empty, so the final group is always closed.
                For x As Integer = 2 To intRow
                    ''Summary Trendline checking
                    VarValue = 0.0
                    ' TLFormulaAdaanced holds the current row's key as text; CStr turns an empty
                    ' cell into an empty string.
                    TLFormulaAdaanced = CStr(Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(x, iColCountVId).Value)

                    ' Same key in the next row: this row joins the open group and nothing is
                    ' written yet.
                    If TLFormulaAdaanced = Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(x + 1, iColCountVId).Value Then
                        trendlineRow.Add(x)
                        selValue2.Add(Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(x, iColCountMain).Value)
                    Else
                        ' Key changes after this row, so it is the group's last row and the group
                        ' is closed and written. Example with keys A, A, B in rows 2 to 4: row 2
                        ' is added, row 3 closes group A with rows 2 and 3, and row 4 closes group
                        ' B on its own.
                        If TLFormulaAdaanced <> Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(x + 1, iColCountVId).Value Then
                            trendlineRow.Add(x)
                            selValue2.Add(Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(x, iColCountMain).Value)
                            ' The spread is (max - min) * 100 / min over the group's values. For
                            ' 80, 100 and 120 it gives (120 - 80) * 100 / 80 = 50. A single-row
                            ' group gives 0. With a minimum of 0 and a larger maximum, the Double
                            ' division yields positive infinity.
                            VarValue = CDbl(((selValue2.Max - selValue2.Min) * 100) / selValue2.Min)

                            ' Only when DB_Trendline12 is "Variance" is the spread used as a
                            ' filter; otherwise every closed group is written.
                            If GlobalVariable1.DB_Trendline12 = "Variance" Then
                                ' A group is written when its spread is above the threshold in
                                ' DB_Trendline13, or when that threshold is 0, so 0 turns the
                                ' filter off. With the 50 from the example, a threshold of 30
                                ' writes the group and 60 drops it. A threshold that is not
                                ' numeric makes CDbl throw to the outer Catch.
                                If VarValue > CDbl(GlobalVariable1.DB_Trendline13) Or CDbl(GlobalVariable1.DB_Trendline13) = 0 Then

                                    ' The group's rows are consecutive, so the range from its
                                    ' first to its last row in the main column covers exactly its
                                    ' values.
                                    Globals.ThisAddIn.Application.Worksheets(StrSheet).Range(Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(trendlineRow(0), iColCountMain), Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(trendlineRow(trendlineRow.Count - 1), iColCountMain)).Copy()
                                    ' Excel can select cells only on the active sheet, so the
                                    ' output sheet is activated before the paste target is chosen.
                                    Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Activate()
                                    iLastRow = iLastRow + 1
                                    ' Column A of the output row gets the group key.
                                    Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Cells(iLastRow, 1).Value = TLFormulaAdaanced

                                    ' For sparklines the values start in column C, leaving column
                                    ' B free for the sparkline; for a chart they start in B, right
                                    ' after the key.
                                    If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                        Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Range("C" & CStr(iLastRow)).Select()
                                    Else
                                        If GlobalVariable1.DB_Trendline15 = "Chart" Then
                                            Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Range("B" & CStr(iLastRow)).Select()
                                        End If
                                    End If
                                    ' Transposing turns the vertical run of values into one
                                    ' horizontal row, for example three values into C, D and E.
                                    ' The paste goes to whatever is selected, so it depends on the
                                    ' Select just above.
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll,
                                                                      Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone,
                                                                      SkipBlanks:=False,
                                                                      Transpose:=True)
                                    ' Ending copy mode clears the copy marquee on the source
                                    ' before the next copy.
                                    Globals.ThisAddIn.Application.CutCopyMode = False
                                End If

                            Else

                                ' Same write as the filtered branch, done for every closed group
                                ' when the filter is not in use.
                                Globals.ThisAddIn.Application.Worksheets(StrSheet).Range(Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(trendlineRow(0), iColCountMain), Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(trendlineRow(trendlineRow.Count - 1), iColCountMain)).Copy()
                                Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Activate()
                                iLastRow = iLastRow + 1
                                Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Cells(iLastRow, 1).Value = TLFormulaAdaanced

                                If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                    Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Range("C" & CStr(iLastRow)).Select()
                                Else
                                    If GlobalVariable1.DB_Trendline15 = "Chart" Then
                                        Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Range("B" & CStr(iLastRow)).Select()
                                    End If
                                End If
                                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll,
                                                                  Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone,
                                                                  SkipBlanks:=False,
                                                                  Transpose:=True)
                                Globals.ThisAddIn.Application.CutCopyMode = False
                            End If
                            ' Clearing both lists starts the next group empty. The source sheet is
                            ' reactivated because the next row's reads and copies happen there.
                            selValue2.Clear()
                            trendlineRow.Clear()
                            Globals.ThisAddIn.Application.Worksheets(StrSheet).Activate()
                        End If
                    End If

                Next

            ElseIf GlobalVariable1.DB_Trendline21 = "Details" Then

                ' Col_VTypeBase holds the current row's second key in two-key Details mode.
                Dim Col_VTypeBase As String = ""

                ' Details mode has two forms. With Col_VType set, a group is a run where both the
                ' base key and the key column stay the same. Without it, groups follow the key
                ' column alone, as in Summary mode.
                For x As Integer = 2 To intRow
                    If Not (Col_VType = "") Then
                        ' Here TLFormulaAdaanced is the outer key from the base column and
                        ' Col_VTypeBase is the inner key from the key column.
                        TLFormulaAdaanced = CStr(Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(x, iColCountBase).Value)
                        Col_VTypeBase = CStr(Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(x, iColCount).Value)

                        ' If both keys stay the same in the next row, the group stays open; a
                        ' change in either one closes it.
                        If TLFormulaAdaanced = Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(x + 1, iColCountBase).Value Then

                            If Col_VTypeBase = Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(x + 1, iColCount).Value Then
                                trendlineRow.Add(x)
                                selValue2.Add(Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(x, iColCountMain).Value)
                            Else
                                ' The inner key changes while the outer key stays the same, so the
                                ' group closes. Example: base X, X with key P, Q in rows 2 and 3
                                ' gives two output rows, X P and X Q.
                                If Col_VTypeBase <> Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(x + 1, iColCount).Value Then
                                    trendlineRow.Add(x)
                                    selValue2.Add(Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(x, iColCountMain).Value)
                                    VarValue = CDbl(((selValue2.Max - selValue2.Min) * 100) / selValue2.Min)
                                    If GlobalVariable1.DB_Trendline12 = "Variance" Then
                                        If VarValue > CDbl(GlobalVariable1.DB_Trendline13) Or CDbl(GlobalVariable1.DB_Trendline13) = 0 Then
                                            Globals.ThisAddIn.Application.Worksheets(StrSheet).Range(Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(trendlineRow(0), iColCountMain), Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(trendlineRow(trendlineRow.Count - 1), iColCountMain)).Copy()
                                            Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Activate()
                                            iLastRow = iLastRow + 1
                                            ' Two-key rows carry the outer key in column A and the
                                            ' inner key in column B. Values therefore start in D
                                            ' for sparklines (with C left for the sparkline) or in
                                            ' C for a chart.
                                            Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Cells(iLastRow, 1).Value = TLFormulaAdaanced
                                            Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Cells(iLastRow, 2).Value = Col_VTypeBase
                                            If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                                Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Range("D" & CStr(iLastRow)).Select()
                                            Else
                                                If GlobalVariable1.DB_Trendline15 = "Chart" Then
                                                    Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Range("C" & CStr(iLastRow)).Select()
                                                End If
                                            End If

                                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll,
                                                                      Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone,
                                                                      SkipBlanks:=False,
                                                                      Transpose:=True)
                                            Globals.ThisAddIn.Application.CutCopyMode = False
                                        End If

                                    Else

                                        ' Unfiltered write of the closed two-key group, with the
                                        ' same layout as the filtered branch.
                                        Globals.ThisAddIn.Application.Worksheets(StrSheet).Range(Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(trendlineRow(0), iColCountMain), Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(trendlineRow(trendlineRow.Count - 1), iColCountMain)).Copy()
                                        Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Activate()
                                        iLastRow = iLastRow + 1
                                        Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Cells(iLastRow, 1).Value = TLFormulaAdaanced
                                        Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Cells(iLastRow, 2).Value = Col_VTypeBase
                                        If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                            Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Range("D" & CStr(iLastRow)).Select()
                                        Else
                                            If GlobalVariable1.DB_Trendline15 = "Chart" Then
                                                Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Range("C" & CStr(iLastRow)).Select()
                                            End If
                                        End If
                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll,
                                                                  Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone,
                                                                  SkipBlanks:=False,
                                                                  Transpose:=True)
                                        Globals.ThisAddIn.Application.CutCopyMode = False
                                    End If
                                    ' Reset after a group closed by an inner-key change, then back
                                    ' to the source sheet for the next row.
                                    selValue2.Clear()
                                    trendlineRow.Clear()
                                    Globals.ThisAddIn.Application.Worksheets(StrSheet).Activate()
                                End If
                            End If
                        Else
                            ' The outer key changes, so the group closes whatever the inner key
                            ' does.
                            If TLFormulaAdaanced <> Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(x + 1, iColCountBase).Value Then
                                trendlineRow.Add(x)
                                selValue2.Add(Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(x, iColCountMain).Value)
                                ' Same spread formula as in Summary mode, taken over the group now
                                ' being closed.
                                VarValue = CDbl(((selValue2.Max - selValue2.Min) * 100) / selValue2.Min)
                                If GlobalVariable1.DB_Trendline12 = "Variance" Then
                                    If VarValue > CDbl(GlobalVariable1.DB_Trendline13) Or CDbl(GlobalVariable1.DB_Trendline13) = 0 Then
                                        Globals.ThisAddIn.Application.Worksheets(StrSheet).Range(Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(trendlineRow(0), iColCountMain), Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(trendlineRow(trendlineRow.Count - 1), iColCountMain)).Copy()
                                        Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Activate()
                                        iLastRow = iLastRow + 1
                                        Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Cells(iLastRow, 1).Value = TLFormulaAdaanced
                                        Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Cells(iLastRow, 2).Value = Col_VTypeBase
                                        If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                            Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Range("D" & CStr(iLastRow)).Select()
                                        Else
                                            If GlobalVariable1.DB_Trendline15 = "Chart" Then
                                                Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Range("C" & CStr(iLastRow)).Select()
                                            End If
                                        End If
                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll,
                                                                  Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone,
                                                                  SkipBlanks:=False,
                                                                  Transpose:=True)
                                        Globals.ThisAddIn.Application.CutCopyMode = False
                                    End If

                                Else

                                    ' Unfiltered write for a group closed by an outer-key change.
                                    Globals.ThisAddIn.Application.Worksheets(StrSheet).Range(Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(trendlineRow(0), iColCountMain), Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(trendlineRow(trendlineRow.Count - 1), iColCountMain)).Copy()
                                    Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Activate()
                                    iLastRow = iLastRow + 1
                                    Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Cells(iLastRow, 1).Value = TLFormulaAdaanced
                                    Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Cells(iLastRow, 2).Value = Col_VTypeBase
                                    If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                        Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Range("D" & CStr(iLastRow)).Select()
                                    Else
                                        If GlobalVariable1.DB_Trendline15 = "Chart" Then
                                            Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Range("C" & CStr(iLastRow)).Select()
                                        End If
                                    End If
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll,
                                                              Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone,
                                                              SkipBlanks:=False,
                                                              Transpose:=True)
                                    Globals.ThisAddIn.Application.CutCopyMode = False
                                End If
                                selValue2.Clear()
                                trendlineRow.Clear()
                                Globals.ThisAddIn.Application.Worksheets(StrSheet).Activate()
                            End If
                        End If
                    Else
                        ' Without a base column, Details mode groups by the key column and uses
                        ' the Summary layout: key in A, values from C or B.
                        TLFormulaAdaanced = CStr(Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(x, iColCount).Value)

                        If TLFormulaAdaanced = Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(x + 1, iColCount).Value Then
                            trendlineRow.Add(x)
                            selValue2.Add(Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(x, iColCountMain).Value)
                        Else
                            If TLFormulaAdaanced <> Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(x + 1, iColCount).Value Then
                                trendlineRow.Add(x)
                                selValue2.Add(Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(x, iColCountMain).Value)
                                VarValue = CDbl(((selValue2.Max - selValue2.Min) * 100) / selValue2.Min)
                                If GlobalVariable1.DB_Trendline12 = "Variance" Then
                                    If VarValue > CDbl(GlobalVariable1.DB_Trendline13) Or CDbl(GlobalVariable1.DB_Trendline13) = 0 Then
                                        Globals.ThisAddIn.Application.Worksheets(StrSheet).Range(Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(trendlineRow(0), iColCountMain), Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(trendlineRow(trendlineRow.Count - 1), iColCountMain)).Copy()
                                        Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Activate()
                                        iLastRow = iLastRow + 1
                                        Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Cells(iLastRow, 1).Value = TLFormulaAdaanced
                                        If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                            Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Range("C" & CStr(iLastRow)).Select()
                                        Else
                                            If GlobalVariable1.DB_Trendline15 = "Chart" Then
                                                Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Range("B" & CStr(iLastRow)).Select()
                                            End If
                                        End If
                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll,
                                                                  Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone,
                                                                  SkipBlanks:=False,
                                                                  Transpose:=True)
                                        Globals.ThisAddIn.Application.CutCopyMode = False
                                    End If

                                Else

                                    Globals.ThisAddIn.Application.Worksheets(StrSheet).Range(Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(trendlineRow(0), iColCountMain), Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(trendlineRow(trendlineRow.Count - 1), iColCountMain)).Copy()
                                    Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Activate()
                                    iLastRow = iLastRow + 1
                                    Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Cells(iLastRow, 1).Value = TLFormulaAdaanced
                                    If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                        Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Range("C" & CStr(iLastRow)).Select()
                                    Else
                                        If GlobalVariable1.DB_Trendline15 = "Chart" Then
                                            Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Range("B" & CStr(iLastRow)).Select()
                                        End If
                                    End If
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll,
                                                              Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone,
                                                              SkipBlanks:=False,
                                                              Transpose:=True)
                                    Globals.ThisAddIn.Application.CutCopyMode = False
                                End If
                                selValue2.Clear()
                                trendlineRow.Clear()
                                Globals.ThisAddIn.Application.Worksheets(StrSheet).Activate()
                            End If
                        End If
                    End If
                Next

            End If

            ' Puts the saved formulas back now that all copies are done; the cells already pasted
            ' on the output sheet keep plain values.
            If savedRange IsNot Nothing Then savedRange.Formula = savedFormulas

            ' NO RECORDS AVAILABLE
            Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Activate()

            Try
                ' An output sheet with no non-empty cells and no shapes means no group was
                ' written. It gets a message in A1, alerts and screen updating are switched back
                ' on, and the method returns here without calling EndPrb or closing the form.
                If (Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.UsedRange) = 0) And (Globals.ThisAddIn.Application.ActiveSheet.Shapes.Count = 0) Then
                    Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Cells(1, 1).Value = "No Records available"
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
            Catch ex As Exception
            End Try


            If GlobalVariable1.DB_Trendline15 = "Sparklines" Then


                ' The output row count sets how many sparkline cells are made, one per written
                ' group.
                Dim intNewSheetGrandTotalRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                ' A used range address such as "$A$1:$H$5" is cut down to its bottom-right cell,
                ' "H5", which ends the sparkline source range.
                Dim I_locTrend1 As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address)
                Try


                    ' A used range of a single cell has no ":" part, so this indexing throws and
                    ' the Catch skips the sparklines.
                    I_locTrend1 = Split(I_locTrend1, ":")(1)
                    I_locTrend1 = I_locTrend1.Replace("$", "")

                    If GlobalVariable1.DB_Trendline21 = "Summary" Then
                        ' The data range is selected first and then the location column; only the
                        ' second selection matters, because the formatting below reads the
                        ' sparkline group from the current selection.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("C1:" & I_locTrend1).Select()

                        Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B" & CStr(intNewSheetGrandTotalRow)).Select()

                        If GlobalVariable1.DB_Trendline16 = "Lines" Then
                            ' One sparkline per cell of the location column; with the example
                            ' address, B1:B5 gets five sparklines, each drawn from its own row of
                            ' C1:H5.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & CStr(intNewSheetGrandTotalRow)).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkLine, SourceData:="C1:" & I_locTrend1)

                        ElseIf GlobalVariable1.DB_Trendline16 = "Column" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & CStr(intNewSheetGrandTotalRow)).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkColumn, SourceData:="C1:" & I_locTrend1)

                        ElseIf GlobalVariable1.DB_Trendline16 = "WinLoss" Then
                            ' "WinLoss" maps to the stacked-100 column sparkline type, which is
                            ' Excel's win/loss kind.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & CStr(intNewSheetGrandTotalRow)).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkColumnStacked100, SourceData:="C1:" & I_locTrend1)
                        End If

                    ElseIf GlobalVariable1.DB_Trendline21 = "Details" Then

                        ' Two-key layout: sparklines in column C with values from D, matching what
                        ' the two-key Details loop wrote.
                        If Not (Col_VType = "") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("D1:" & I_locTrend1).Select()

                            Globals.ThisAddIn.Application.ActiveSheet.Range("C1:C" & CStr(intNewSheetGrandTotalRow)).Select()

                            If GlobalVariable1.DB_Trendline16 = "Lines" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:$C$" & CStr(intNewSheetGrandTotalRow)).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkLine, SourceData:="D1:" & I_locTrend1)

                            ElseIf GlobalVariable1.DB_Trendline16 = "Column" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:$C$" & CStr(intNewSheetGrandTotalRow)).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkColumn, SourceData:="D1:" & I_locTrend1)

                            ElseIf GlobalVariable1.DB_Trendline16 = "WinLoss" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:$C$" & CStr(intNewSheetGrandTotalRow)).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkColumnStacked100, SourceData:="D1:" & I_locTrend1)
                            End If

                        Else

                            ' One-key Details layout matches Summary: sparklines in column B,
                            ' values from C.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("C1:" & I_locTrend1).Select()

                            Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B" & CStr(intNewSheetGrandTotalRow)).Select()

                            If GlobalVariable1.DB_Trendline16 = "Lines" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & CStr(intNewSheetGrandTotalRow)).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkLine, SourceData:="C1:" & I_locTrend1)

                            ElseIf GlobalVariable1.DB_Trendline16 = "Column" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & CStr(intNewSheetGrandTotalRow)).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkColumn, SourceData:="C1:" & I_locTrend1)

                            ElseIf GlobalVariable1.DB_Trendline16 = "WinLoss" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & CStr(intNewSheetGrandTotalRow)).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkColumnStacked100, SourceData:="C1:" & I_locTrend1)
                            End If

                        End If

                    End If

                    ' Item(1) is the group just added on the selected location range. If
                    ' DB_Trendline16 matched none of the types, no group exists; this throws into
                    ' the Catch and the sparklines stay unstyled.
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).SeriesColor.ThemeColor = 5
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).SeriesColor.TintAndShade = -0.499984740745262

                    ' Each point kind gets a theme colour index plus a tint; a negative tint
                    ' darkens the theme colour and a positive one lightens it.
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Negative.Color.ThemeColor = 6
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Negative.Color.TintAndShade = 0

                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Markers.Color.ThemeColor = 5
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Markers.Color.TintAndShade = -0.499984740745262

                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Highpoint.Color.ThemeColor = 5
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Highpoint.Color.TintAndShade = 0

                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Lowpoint.Color.ThemeColor = 5

                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Lowpoint.Color.TintAndShade = 0

                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Firstpoint.Color.ThemeColor = 5

                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Firstpoint.Color.TintAndShade = 0.399975585192419

                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Lastpoint.Color.ThemeColor = 5
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Lastpoint.Color.TintAndShade = 0.399975585192419

                Catch ex As Exception
                End Try

            End If


            ' The values were pasted with xlPasteAll, which also brings over the source cells'
            ' borders, so every border on the active output sheet is removed.
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            Globals.ThisAddIn.Application.Selection.Borders(XlBordersIndex.xlDiagonalDown).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(XlBordersIndex.xlDiagonalUp).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(XlBordersIndex.xlEdgeLeft).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(XlBordersIndex.xlEdgeTop).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(XlBordersIndex.xlEdgeBottom).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(XlBordersIndex.xlEdgeRight).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(XlBordersIndex.xlInsideVertical).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.Constants.xlNone

            ' AutoFit runs on the output sheet by name. Selecting A1 then drops the whole-sheet
            ' selection made above.
            Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Columns.AutoFit()
            Globals.ThisAddIn.Application.Worksheets(StrSheetnew).Cells(1, 1).Select()

            ' The chart is built after the border clearing and AutoFit, so a copied chart sheet
            ' inherits the cleaned formatting.
            If GlobalVariable1.DB_Trendline15 = "Chart" Then
                Dim newsheetChart As String

                ' TrendChartNewsheet puts the chart on a copy of the output sheet, leaving the
                ' output sheet itself without a chart.
                If GlobalVariable1.TrendChartNewsheet Then
                    Dim strChartSheet As String = ""

                    ' Sheet.Copy with After makes the copy the active sheet, which the renames
                    ' below act on.
                    Globals.ThisAddIn.Application.Sheets(StrSheetnew).Copy(After:=Globals.ThisAddIn.Application.Sheets(StrSheetnew))

                    Try
                        strChartSheet = StrSheetnew & "_Chart"
                        Globals.ThisAddIn.Application.ActiveSheet.Name = strChartSheet
                    Catch ex As Exception
                        ' If the name is already taken, the current second is appended, as in
                        ' "_Chart42". A second failure here goes to the outer Catch.
                        strChartSheet = StrSheetnew & "_Chart" & CStr(Now.Second)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = strChartSheet
                    End Try
                    Globals.ThisAddIn.Application.Worksheets(strChartSheet).Activate()
                End If


                ' Address of all data on the active sheet (the output sheet or its copy), used
                ' both to place and to feed the chart.
                newsheetChart = CStr(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address)

                ' Defining anchor position
                Globals.ThisAddIn.Application.ActiveSheet.Range(newsheetChart).Select()

                ' AddChart picks up the selected range; SetSourceData then sets it explicitly,
                ' resolving the address against the active sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Shapes.AddChart.Select()
                Globals.ThisAddIn.Application.ActiveChart.ChartType = Excel.XlChartType.xlLine
                CType(Globals.ThisAddIn.Application.ActiveChart, Microsoft.Office.Interop.Excel._Chart).SetSourceData(Globals.ThisAddIn.Application.Range(newsheetChart))

                ' ApplyLayout applies one of Excel's built-in chart layouts by its index.
                CType(Globals.ThisAddIn.Application.ActiveChart, Microsoft.Office.Interop.Excel._Chart).ApplyLayout(1)
                If Not (GlobalVariable1.TrendChartPositionBelow) Then
                    ' Placement to the right of the data: the chart spans seven columns starting
                    ' one past the used width, over rows 1 to 13. With 10 used columns that is
                    ' K1:Q13.
                    Dim inColumnCount As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count)
                    ' Set values for range
                    Dim outVal1 As String = ""
                    Dim outVal2 As String = ""
                    ' The letters come from cell addresses on the source sheet, but only the
                    ' column letter is used, and that letter is the same on any sheet.
                    outVal1 = Split(Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(1, inColumnCount + 1).Address, "$")(1)
                    outVal2 = Split(Globals.ThisAddIn.Application.Worksheets(StrSheet).Cells(1, inColumnCount + 7).Address, "$")(1)

                    Dim rng1 As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range(outVal1 & "1:" & outVal2 & "13")

                    ' Set space between chart and cell
                    Dim newchart1 As Excel.ChartObject = Globals.ThisAddIn.Application.ActiveSheet.ChartObjects(1)

                    ' ChartObjects(1) is the chart added above, since this sheet was created
                    ' during this call. Top and Left come from the first cell of the target block,
                    ' and Width and Height from the whole block, so the chart covers it exactly.
                    With newchart1
                        .Top = rng1(1).Top
                        .Left = rng1(1).Left
                        .Width = rng1.Width
                        .Height = rng1.Height
                    End With

                ElseIf GlobalVariable1.TrendChartPositionBelow Then
                    ' Placement below the data: one blank row after it, then columns A to G over
                    ' 14 rows. With 5 used rows that is A7:G20.
                    Dim inColumnCount As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)
                    ' Set values for range
                    Dim rng As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range("A" & CStr(inColumnCount + 2) & ":" & "G" & CStr(inColumnCount + 15))

                    ' Set space between chart and cell
                    Dim newchart As Excel.ChartObject = Globals.ThisAddIn.Application.ActiveSheet.ChartObjects(1)

                    ' Same fit-to-block sizing as the side placement, using the block below the
                    ' data.
                    With newchart
                        .Top = rng(1).Top
                        .Left = rng(1).Left
                        .Width = rng.Width
                        .Height = rng.Height
                    End With
                End If

            End If

            ' The Catch below repeats this cleanup, so Excel is never left with screen updating
            ' off. It shows the error, and the form closes either way.
            GlobalVariable1.EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            ' Closing the form ends the run and leaves the output sheet, or its chart copy,
            ' active.
            Me.Close()

        Catch ex As Exception
            Try
                ' The restore has its own Try so that a failure there still lets screen updating,
                ' alerts and the message run.
                If savedRange IsNot Nothing Then savedRange.Formula = savedFormulas
            Catch ex2 As Exception
            End Try
            GlobalVariable1.EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            ' The error text is shown in an information box and nothing is rethrown, so callers
            ' never see the exception.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        End Try

    End Sub

End Class
