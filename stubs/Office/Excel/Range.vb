' Stand-in for Excel's Range object (Microsoft.Office.Interop.Excel): one or more rectangular areas
' of a worksheet whose cells live in ClosedXML. Values, formulas (A1 and R1C1, evaluated by ClosedXML),
' number formats, selection, restructuring (insert/delete), find/replace, fills, copy/paste,
' auto filter, special cells and sorting act on those cells as Excel does.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Reflection
Imports System.Text
Imports ClosedXML.Excel
Imports Microsoft.VisualBasic.CompilerServices

Namespace Microsoft.Office.Interop.Excel

    Friend Enum RangeKind
        Cells
        Rows
        Columns
    End Enum

    <DefaultMember("Item")>
    Public Class Range
        Implements IEnumerable, IConvertible
        Friend ReadOnly Ws As Worksheet
        Friend ReadOnly Areas_ As List(Of Area)
        Friend ReadOnly Kind As RangeKind

        Friend Sub New(ws As Worksheet, a As Area)
            Me.New(ws, New List(Of Area) From {a}, RangeKind.Cells)
        End Sub

        Friend Sub New(ws As Worksheet, areas As List(Of Area), Optional kind As RangeKind = RangeKind.Cells)
            Me.Ws = ws
            Me.Areas_ = areas
            Me.Kind = kind
            If areas.Count = 0 Then Throw ComException("No cells were found.")
        End Sub

        Friend ReadOnly Property FA As Area
            Get
                Return Areas_(0)
            End Get
        End Property

        Friend ReadOnly Property Bounds As Area
            Get
                Dim b = Areas_(0)
                For Each x In Areas_
                    b = New Area(Math.Min(b.R1, x.R1), Math.Min(b.C1, x.C1), Math.Max(b.R2, x.R2), Math.Max(b.C2, x.C2))
                Next
                Return b
            End Get
        End Property

        Private ReadOnly Property XLs As IXLWorksheet
            Get
                Return Ws.XL
            End Get
        End Property

        Friend Function Cell(r As Integer, c As Integer) As IXLCell
            Return Ws.XL.Cell(r, c)
        End Function

        ''' <summary>The part of an area that can hold content (bounded by the used range).</summary>
        Friend Function ReadArea(a As Area) As Area?
            Dim lr = Ws.LastRow(), lc = Ws.LastCol()
            Dim r2 = Math.Min(a.R2, lr), c2 = Math.Min(a.C2, lc)
            If r2 < a.R1 OrElse c2 < a.C1 Then Return Nothing
            Return New Area(a.R1, a.C1, r2, c2)
        End Function

        ''' <summary>Where a write lands: whole rows/columns are bounded by the used range.</summary>
        Friend Function WriteArea(a As Area) As Area?
            ' Writes to whole rows, whole columns, or more than two million cells stop at the used
            ' range in this stub. A start beyond the used range still writes its first row or
            ' column. Excel instead fills every cell of the range. Both Value and ClearContents go
            ' through this, so they only reach cells up to the last used row and column.
            If a.IsFullCols OrElse a.IsFullRows OrElse CLng(a.Rows) * a.Cols > 2000000L Then
                Dim lr = Math.Max(Ws.LastRow(), a.R1), lc = Math.Max(Ws.LastCol(), a.C1)
                Return New Area(a.R1, a.C1, Math.Min(a.R2, lr), Math.Min(a.C2, lc))
            End If
            Return a
        End Function

        Friend Iterator Function CellsOf(Optional forWrite As Boolean = False) As IEnumerable(Of IXLCell)
            For Each a0 In Areas_
                Dim x = If(forWrite, WriteArea(a0), ReadArea(a0))
                If x Is Nothing Then Continue For
                Dim a = x.Value
                For r = a.R1 To a.R2
                    For c = a.C1 To a.C2
                        Yield Ws.XL.Cell(r, c)
                    Next
                Next
            Next
        End Function

        Friend Function ScalarValue() As Object
            Return CellValue(Cell(FA.R1, FA.C1))
        End Function

        Friend Shared Function IsBlank(c As IXLCell) As Boolean
            Return Not c.HasFormula AndAlso SafeValue(c).Type = XLDataType.Blank
        End Function

        Friend Sub ForStyle(action As Action(Of IXLStyle))
            For Each a In Areas_
                If a.IsFullCols AndAlso a.IsFullRows Then
                    action(XLs.Style)
                ElseIf a.IsFullCols Then
                    action(XLs.Columns(a.C1, a.C2).Style)
                ElseIf a.IsFullRows Then
                    action(XLs.Rows(a.R1, a.R2).Style)
                Else
                    action(XLs.Range(a.R1, a.C1, a.R2, a.C2).Style)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Getters built on FirstStyle report only the top-left cell in this stub. Excel gives Null
        ''' when the cells of the range disagree, for example on number format, alignment, wrap or
        ''' indent.
        ''' </summary>
        Friend ReadOnly Property FirstStyle As IXLStyle
            Get
                Return Cell(FA.R1, FA.C1).Style
            End Get
        End Property

#Region "Identity"
        Public ReadOnly Property Application As Application
            Get
                Return Ws.Application
            End Get
        End Property

        Public ReadOnly Property Worksheet As Worksheet
            Get
                Return Ws
            End Get
        End Property

        Public ReadOnly Property Parent As Object
            Get
                Return Ws
            End Get
        End Property

        Public ReadOnly Property Row As Integer
            Get
                Return FA.R1
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return FA.C1
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                ' CountLarge is clamped here, so a whole sheet of about 17 billion cells gives
                ' Integer.MaxValue. Excel raises an overflow error from Count on such a range.
                Return CInt(Math.Min(CountLarge, Integer.MaxValue))
            End Get
        End Property

        Public ReadOnly Property CountLarge As Object
            Get
                Dim n As Long = 0
                For Each a In Areas_
                    Select Case Kind
                        Case RangeKind.Rows : n += a.Rows
                        Case RangeKind.Columns : n += a.Cols
                        Case Else : n += CLng(a.Rows) * a.Cols
                    End Select
                Next
                Return n
            End Get
        End Property

        Public ReadOnly Property Address(Optional RowAbsolute As Object = Nothing, Optional ColumnAbsolute As Object = Nothing, Optional ReferenceStyle As Object = Nothing, Optional External As Object = Nothing, Optional RelativeTo As Object = Nothing) As String
            Get
                Dim ra = OptBool(RowAbsolute, True), ca = OptBool(ColumnAbsolute, True)
                Dim parts As New List(Of String)
                For Each x In Areas_
                    ' In R1C1 style this stub always gives absolute references such as R2C3:R4C5,
                    ' ignoring RowAbsolute, ColumnAbsolute and RelativeTo. Excel gives bracketed
                    ' relative forms such as R[1]C[2] when asked.
                    If Opt(ReferenceStyle, 1) = XlReferenceStyle.xlR1C1 Then
                        Dim s = "R" & x.R1 & "C" & x.C1
                        If x.Rows > 1 OrElse x.Cols > 1 Then s &= ":R" & x.R2 & "C" & x.C2
                        parts.Add(s)
                    Else
                        parts.Add(AreaAddress(x, ra, ca))
                    End If
                Next
                Dim res = String.Join(",", parts)
                ' Excel wraps the book and sheet in single quotes when the sheet name needs them,
                ' for example one containing a space. This stub never adds the quotes.
                If OptBool(External, False) Then res = "[" & Ws.Book.Name & "]" & Ws.Name & "!" & res
                Return res
            End Get
        End Property

        Public ReadOnly Property Areas As Range()
            Get
                Return Areas_.Select(Function(x) New Range(Ws, x)).ToArray()
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim items As New List(Of Range)
            For Each a0 In Areas_
                Dim x = If(Kind = RangeKind.Cells, ReadArea(a0), New Area?(a0))
                If x Is Nothing Then Continue For
                Dim a = x.Value
                Select Case Kind
                    Case RangeKind.Rows
                        For r = a.R1 To Math.Min(a.R2, Math.Max(Ws.LastRow(), a.R1))
                            items.Add(New Range(Ws, New Area(r, a.C1, r, a.C2)))
                        Next
                    Case RangeKind.Columns
                        For c = a.C1 To Math.Min(a.C2, Math.Max(Ws.LastCol(), a.C1))
                            items.Add(New Range(Ws, New Area(a.R1, c, a.R2, c)))
                        Next
                    Case Else
                        For r = a.R1 To a.R2
                            For c = a.C1 To a.C2
                                items.Add(New Range(Ws, New Area(r, c, r, c)))
                            Next
                        Next
                End Select
            Next
            Return items.GetEnumerator()
        End Function
#End Region

#Region "Navigation"
        ''' <summary>Cells(r, c), Cells(n), Rows(n), Columns("A:FA"), rng("A1"): relative to this range.</summary>
        Default Public Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Object
            Get
                Return ItemRange(RowIndex, ColumnIndex)
            End Get
            Set(value As Object)
                ItemRange(RowIndex, ColumnIndex).Value = value
            End Set
        End Property

        Friend Function ItemRange(RowIndex As Object, ColumnIndex As Object) As Range
            Dim a = Me.FA
            If Not IsMissing(ColumnIndex) Then
                Dim c = If(TypeOf ColumnIndex Is String, ColNumber(CStr(ColumnIndex)), CInt(ColumnIndex))
                Dim r = CInt(RowIndex)
                Return New Range(Ws, New Area(a.R1 + r - 1, a.C1 + c - 1, a.R1 + r - 1, a.C1 + c - 1))
            End If
            If TypeOf RowIndex Is String Then
                Dim s = CStr(RowIndex)
                If Kind = RangeKind.Columns AndAlso System.Text.RegularExpressions.Regex.IsMatch(s.Trim(), "^\$?[FA-Za-z]{1,3}$") Then s = s & ":" & s
                Dim res As New List(Of Area)
                For Each p In ParseAddress(s)
                    ' Rows("5:5") / Columns("B:B") take whole rows or columns of this range.
                    Dim r1 = If(p.IsFullCols OrElse Kind = RangeKind.Columns, a.R1, a.R1 + p.R1 - 1), r2 = If(p.IsFullCols OrElse Kind = RangeKind.Columns, a.R2, a.R1 + p.R2 - 1)
                    Dim c1 = If(p.IsFullRows OrElse Kind = RangeKind.Rows, a.C1, a.C1 + p.C1 - 1), c2 = If(p.IsFullRows OrElse Kind = RangeKind.Rows, a.C2, a.C1 + p.C2 - 1)
                    res.Add(New Area(r1, c1, r2, c2))
                Next
                Return New Range(Ws, res)
            End If
            Dim n = CInt(RowIndex)
            Select Case Kind
                Case RangeKind.Rows
                    Return New Range(Ws, New Area(a.R1 + n - 1, a.C1, a.R1 + n - 1, a.C2))
                Case RangeKind.Columns
                    Return New Range(Ws, New Area(a.R1, a.C1 + n - 1, a.R2, a.C1 + n - 1))
                Case Else
                    Dim w = a.Cols
                    Dim r = a.R1 + (n - 1) \ w, c = a.C1 + (n - 1) Mod w
                    Return New Range(Ws, New Area(r, c, r, c))
            End Select
        End Function

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Ws, Areas_, RangeKind.Cells)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Ws, Areas_, RangeKind.Rows)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Ws, Areas_, RangeKind.Columns)
            End Get
        End Property

        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Get
                Dim r = Ws.Range(Cell1, Cell2)
                Return New Range(Ws, r.Areas_.Select(Function(x) New Area(x.R1 + FA.R1 - 1, x.C1 + FA.C1 - 1, x.R2 + FA.R1 - 1, x.C2 + FA.C1 - 1)).ToList())
            End Get
        End Property

        Public ReadOnly Property EntireRow As Range
            Get
                Return New Range(Ws, Areas_.Select(Function(x) New Area(x.R1, 1, x.R2, MaxCol)).ToList())
            End Get
        End Property

        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(Ws, Areas_.Select(Function(x) New Area(1, x.C1, MaxRow, x.C2)).ToList())
            End Get
        End Property

        Public ReadOnly Property Offset(Optional RowOffset As Object = Nothing, Optional ColumnOffset As Object = Nothing) As Range
            Get
                Dim dr = Opt(RowOffset, 0), dc = Opt(ColumnOffset, 0)
                Return New Range(Ws, Areas_.Select(Function(x) New Area(x.R1 + dr, x.C1 + dc, x.R2 + dr, x.C2 + dc)).ToList(), Kind)
            End Get
        End Property

        Public ReadOnly Property Resize(Optional RowSize As Object = Nothing, Optional ColumnSize As Object = Nothing) As Range
            Get
                Dim a = Me.FA
                Return New Range(Ws, New Area(a.R1, a.C1, a.R1 + Opt(RowSize, a.Rows) - 1, a.C1 + Opt(ColumnSize, a.Cols) - 1))
            End Get
        End Property

        Public ReadOnly Property CurrentRegion As Range
            Get
                Dim a = Me.FA
                Dim r1 = a.R1, c1 = a.C1, r2 = a.R2, c2 = a.C2
                Dim grew = True
                Dim lr = Ws.LastRow(), lc = Ws.LastCol()
                While grew
                    grew = False
                    If r1 > 1 AndAlso Not LineEmpty(r1 - 1, Math.Max(1, c1 - 1), r1 - 1, Math.Min(MaxCol, c2 + 1)) Then r1 -= 1 : grew = True
                    If r2 < lr AndAlso Not LineEmpty(r2 + 1, Math.Max(1, c1 - 1), r2 + 1, Math.Min(MaxCol, c2 + 1)) Then r2 += 1 : grew = True
                    If c1 > 1 AndAlso Not LineEmpty(Math.Max(1, r1 - 1), c1 - 1, Math.Min(MaxRow, r2 + 1), c1 - 1) Then c1 -= 1 : grew = True
                    If c2 < lc AndAlso Not LineEmpty(Math.Max(1, r1 - 1), c2 + 1, Math.Min(MaxRow, r2 + 1), c2 + 1) Then c2 += 1 : grew = True
                End While
                Return New Range(Ws, New Area(r1, c1, r2, c2))
            End Get
        End Property

        Private Function LineEmpty(r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer) As Boolean
            Dim x = ReadArea(New Area(r1, c1, r2, c2))
            If x Is Nothing Then Return True
            For r = x.Value.R1 To x.Value.R2
                For c = x.Value.C1 To x.Value.C2
                    If Not IsBlank(Cell(r, c)) Then Return False
                Next
            Next
            Return True
        End Function

        ''' <summary>Ctrl+arrow from the first cell.</summary>
        Public ReadOnly Property [End](Direction As Object) As Range
            Get
                Dim r = FA.R1, c = FA.C1
                Dim dr = 0, dc = 0
                Select Case CInt(Direction)
                    Case XlDirection.xlDown : dr = 1
                    Case XlDirection.xlUp : dr = -1
                    Case XlDirection.xlToRight : dc = 1
                    Case XlDirection.xlToLeft : dc = -1
                End Select
                Dim lr = Ws.LastRow(), lc = Ws.LastCol()
                Dim inside = Function(rr As Integer, cc As Integer) rr >= 1 AndAlso rr <= MaxRow AndAlso cc >= 1 AndAlso cc <= MaxCol
                Dim empty = Function(rr As Integer, cc As Integer) rr > lr OrElse cc > lc OrElse IsBlank(Cell(rr, cc))
                If Not inside(r + dr, c + dc) Then Return New Range(Ws, New Area(r, c, r, c))
                If Not empty(r, c) AndAlso Not empty(r + dr, c + dc) Then
                    While inside(r + dr, c + dc) AndAlso Not empty(r + dr, c + dc)
                        r += dr : c += dc
                    End While
                Else
                    r += dr : c += dc
                    While inside(r + dr, c + dc) AndAlso empty(r, c)
                        If (dr = 1 AndAlso r > lr) OrElse (dc = 1 AndAlso c > lc) Then
                            If dr = 1 Then r = MaxRow Else c = MaxCol
                            Exit While
                        End If
                        r += dr : c += dc
                    End While
                End If
                Return New Range(Ws, New Area(r, c, r, c))
            End Get
        End Property

        Public Function [Select]() As Object
            Ws.Activate()
            Ws.SelectionRange = New Range(Ws, Areas_)
            Ws.ActiveCellRange = New Range(Ws, New Area(FA.R1, FA.C1, FA.R1, FA.C1))
            Ws.SelectedObject = Nothing
            Return True
        End Function

        Public Function Activate() As Object
            Dim sel = Ws.SelectionRange
            Dim b = sel.Bounds
            If Ws.Book.ActiveWs Is Ws AndAlso FA.Rows = 1 AndAlso FA.Cols = 1 AndAlso FA.R1 >= b.R1 AndAlso FA.R1 <= b.R2 AndAlso FA.C1 >= b.C1 AndAlso FA.C1 <= b.C2 Then
                Ws.ActiveCellRange = New Range(Ws, FA)
            Else
                [Select]()
            End If
            Return True
        End Function

        Public Function Show() As Object
            ' Show does nothing here and reports success. Excel scrolls the active window to bring
            ' the range into view.
            Return True
        End Function
#End Region

#Region "Content"
        Public Property Value As Object
            Get
                Return GetValues(AddressOf CellValue)
            End Get
            Set(v As Object)
                SetValues(v)
            End Set
        End Property

        Public Property Value2 As Object
            Get
                Return GetValues(AddressOf CellValue2)
            End Get
            Set(v As Object)
                SetValues(v)
            End Set
        End Property

        Private Function GetValues(f As Func(Of IXLCell, Object)) As Object
            Dim a = Me.FA
            If a.Rows = 1 AndAlso a.Cols = 1 Then Return f(Cell(a.R1, a.C1))
            ' Above a million cells the returned array is cut down to the used part of the range
            ' in this stub, so its bounds can be smaller than the range. Excel returns an array
            ' the full size of the range.
            If CLng(a.Rows) * a.Cols > 1000000L Then
                Dim x = ReadArea(a)
                If x Is Nothing Then Return Nothing
                a = x.Value
            End If
            Dim arr = Array.CreateInstance(GetType(Object), New Integer() {a.Rows, a.Cols}, New Integer() {1, 1})
            For r = a.R1 To a.R2
                For c = a.C1 To a.C2
                    arr.SetValue(f(Cell(r, c)), r - a.R1 + 1, c - a.C1 + 1)
                Next
            Next
            Return arr
        End Function

        Private Sub SetValues(v As Object)
            If TypeOf v Is Range Then v = CType(v, Range).Value
            If TypeOf v Is Array AndAlso Not TypeOf v Is Byte() Then
                Dim arr = CType(v, Array)
                Dim a = Me.FA
                If arr.Rank = 2 Then
                    Dim lb0 = arr.GetLowerBound(0), lb1 = arr.GetLowerBound(1)
                    ' Cells beyond the array's size are left unchanged in this stub. Excel writes
                    ' #N/A into the cells of the range that a smaller array does not cover.
                    For i = 0 To Math.Min(arr.GetLength(0), a.Rows) - 1
                        For j = 0 To Math.Min(arr.GetLength(1), a.Cols) - 1
                            SetInput(Cell(a.R1 + i, a.C1 + j), arr.GetValue(lb0 + i, lb1 + j))
                        Next
                    Next
                Else
                    Dim lb = arr.GetLowerBound(0)
                    For r = a.R1 To a.R2
                        For j = 0 To Math.Min(arr.Length, a.Cols) - 1
                            SetInput(Cell(r, a.C1 + j), arr.GetValue(lb + j))
                        Next
                    Next
                End If
                Return
            End If
            If IsMissing(v) OrElse (TypeOf v Is String AndAlso CStr(v) = "") Then
                ClearWith(XLClearOptions.Contents)
                Return
            End If
            If TypeOf v Is String AndAlso CStr(v).StartsWith("=") AndAlso CStr(v).Length > 1 Then
                Formula = v
                Return
            End If
            For Each c In CellsOf(True)
                SetInput(c, v)
            Next
        End Sub

        Public ReadOnly Property Text As Object
            Get
                ' Only the first cell's formatted text is given. Excel returns Null when the cells
                ' show different text, and shows "####" where a number is too wide for its column.
                Return FormattedText(Cell(FA.R1, FA.C1))
            End Get
        End Property

        Public ReadOnly Property HasFormula As Object
            Get
                ' Only the first cell is checked. Excel returns True only when every cell has a
                ' formula, and Null for a mix.
                Return Cell(FA.R1, FA.C1).HasFormula
            End Get
        End Property

        Public Property Formula As Object
            Get
                ' A block gives one entry a cell, as Excel does; setting that array back restores it.
                Return GetValues(AddressOf FormulaOf)
            End Get
            Set(v As Object)
                Dim s = If(v Is Nothing, "", v.ToString())
                If s.Length > 1 AndAlso s(0) = "="c Then
                    ' Relative references shift from cell to cell, as Excel does for a block.
                    Dim first = Cell(FA.R1, FA.C1)
                    first.FormulaA1 = s.Substring(1)
                    Dim r1c1 = first.FormulaR1C1
                    For Each c In CellsOf(True)
                        If c.Address.RowNumber = FA.R1 AndAlso c.Address.ColumnNumber = FA.C1 Then Continue For
                        c.FormulaR1C1 = r1c1
                    Next
                Else
                    SetValues(v)
                End If
            End Set
        End Property

        Private Function FormulaOf(c As IXLCell) As Object
            If c.HasFormula Then Return "=" & c.FormulaA1
            Return RawText(c)
        End Function

        Public Property FormulaR1C1 As Object
            Get
                Dim c = Cell(FA.R1, FA.C1)
                If c.HasFormula Then Return "=" & c.FormulaR1C1
                Return RawText(c)
            End Get
            Set(v As Object)
                Dim s = If(v Is Nothing, "", v.ToString())
                If s.Length > 1 AndAlso s(0) = "="c Then
                    Dim f = s.Substring(1)
                    For Each c In CellsOf(True)
                        c.FormulaR1C1 = f
                    Next
                Else
                    SetValues(v)
                End If
            End Set
        End Property

        Public Property FormulaLocal As Object
            Get
                ' The formula is returned and set as written, with no translation of function
                ' names or separators into the user's language as Excel does for FormulaLocal.
                Return Formula
            End Get
            Set(v As Object)
                Formula = v
            End Set
        End Property

        Public Property NumberFormat As Object
            Get
                Dim nf = FirstStyle.NumberFormat
                If Not String.IsNullOrEmpty(nf.Format) Then Return nf.Format
                Select Case nf.NumberFormatId
                    Case 1 : Return "0"
                    Case 2 : Return "0.00"
                    Case 3 : Return "#,##0"
                    Case 4 : Return "#,##0.00"
                    Case 9 : Return "0%"
                    Case 10 : Return "0.00%"
                    Case 14 : Return "m/d/yyyy"
                    Case 22 : Return "m/d/yyyy h:mm"
                    Case 49 : Return "@"
                    ' Only the built-in format ids listed here are named. Any other id, such as a
                    ' scientific or fraction format stored without a format string, reads back as
                    ' "General". Excel returns the actual format code.
                    Case Else : Return "General"
                End Select
            End Get
            Set(v As Object)
                Dim f = If(v Is Nothing, "General", v.ToString())
                If String.Equals(f, "General", StringComparison.OrdinalIgnoreCase) Then
                    ForStyle(Sub(st) st.NumberFormat.NumberFormatId = 0)
                Else
                    ForStyle(Sub(st) st.NumberFormat.Format = f)
                End If
            End Set
        End Property

        Public Property NumberFormatLocal As Object
            Get
                ' As with FormulaLocal, no localisation of the format code takes place here.
                Return NumberFormat
            End Get
            Set(v As Object)
                NumberFormat = v
            End Set
        End Property

        Private _style As Object = "Normal"
        ''' <summary>
        ''' The style name lives on this Range object, not on its cells. A new Range over the same
        ''' cells reads "Normal" again, and only the number format that StyleNumberFormat gives
        ''' reaches the cells. In Excel, Style belongs to the cells.
        ''' </summary>
        Public Property Style As Object
            Get
                Return _style
            End Get
            Set(v As Object)
                _style = v
                Dim f = StyleNumberFormat(CStr(v))
                If f IsNot Nothing Then NumberFormat = f
            End Set
        End Property

        Public Property Name As Object
            Get
                For Each n In Ws.Book.XL.DefinedNames
                    ' This stub returns the name's text, matched by the end of its reference
                    ' without regard to sheet, or Nothing. Excel returns a Name object.
                    If n.RefersTo.Replace("$", "").EndsWith(AreaAddress(FA, False, False)) Then Return n.Name
                Next
                Return Nothing
            End Get
            Set(v As Object)
                ' An invalid or clashing name is silently ignored here. Excel raises an error.
                Try
                    XLs.Range(FA.R1, FA.C1, FA.R2, FA.C2).AddToNamed(CStr(v), XLScope.Workbook)
                Catch
                End Try
            End Set
        End Property

        Public Function ClearContents() As Object
            ClearWith(XLClearOptions.Contents)
            Return True
        End Function

        Public Function Clear() As Object
            ClearWith(XLClearOptions.All)
            Return True
        End Function

        Public Function ClearFormats() As Object
            ClearWith(XLClearOptions.AllFormats)
            Return True
        End Function

        Friend Sub ClearWith(opt As XLClearOptions)
            For Each a0 In Areas_
                Dim x = WriteArea(a0)
                If x Is Nothing Then Continue For
                Dim a = x.Value
                If opt = XLClearOptions.Contents Then
                    XLs.Range(a.R1, a.C1, a.R2, a.C2).Clear(XLClearOptions.Contents)
                Else
                    XLs.Range(a0.R1, a0.C1, a0.R2, a0.C2).Clear(opt)
                End If
            Next
        End Sub

        Public Function Calculate() As Object
            ' Nothing is recalculated here and success is always reported. Excel recalculates the
            ' range's formulas.
            Return True
        End Function

        ''' <summary>Writes a recordset's rows (no header) from the first cell; read late-bound.</summary>
        Public Function CopyFromRecordset(Data As Object, Optional MaxRows As Object = Nothing, Optional MaxColumns As Object = Nothing) As Integer
            Dim rs As Object = Data
            Dim n As Integer = CInt(rs.Fields.Count)
            Dim maxC = Math.Min(n, Opt(MaxColumns, n))
            Dim maxR = Opt(MaxRows, Integer.MaxValue)
            Dim r = 0
            While Not CBool(rs.EOF) AndAlso r < maxR
                For i = 0 To maxC - 1
                    SetTyped(Cell(FA.R1 + r, FA.C1 + i), rs.Fields(i).Value)
                Next
                r += 1
                rs.MoveNext()
            End While
            Return r
        End Function

        ''' <summary>Rows a copy takes: all areas' rows (bounded by the used range for whole
        ''' columns), skipping rows an applied auto filter hides, as Excel copies only those shown.</summary>
        Friend Function CopyRows() As List(Of Integer)
            Dim res As New List(Of Integer)
            Dim filtered = Ws.FilterMode
            Dim fa = If(filtered, Ws.FilterArea.Value, Nothing)
            For Each a0 In Areas_.OrderBy(Function(x) x.R1)
                Dim x = If(a0.IsFullCols OrElse a0.IsFullRows, ReadArea(a0), New Area?(a0))
                If x Is Nothing Then Continue For
                For r = x.Value.R1 To x.Value.R2
                    If filtered AndAlso r > fa.R1 AndAlso r <= fa.R2 AndAlso XLs.Row(r).IsHidden Then Continue For
                    If Not res.Contains(r) Then res.Add(r)
                Next
            Next
            Return res
        End Function

        Friend Function ToTabText() As String
            Dim sb As New StringBuilder()
            Dim x = If(FA.IsFullCols OrElse FA.IsFullRows, ReadArea(FA), New Area?(FA))
            If x Is Nothing Then Return ""
            Dim a = x.Value
            For Each r In CopyRows()
                For c = a.C1 To a.C2
                    If c > a.C1 Then sb.Append(vbTab)
                    sb.Append(FormattedText(Cell(r, c)))
                Next
                ' Excel ends each line with CR LF; the add-in splits what it reads back at
                ' Environment.NewLine, which is LF here.
                sb.Append(Environment.NewLine)
            Next
            Return sb.ToString()
        End Function

        ''' <summary>Tab-separated lines written from the first cell, parsed as typed input.</summary>
        Friend Sub PasteText(text As String)
            Dim lines = text.Replace(vbCrLf, vbLf).Split(ChrW(10))
            Dim n = lines.Length
            If n > 0 AndAlso lines(n - 1) = "" Then n -= 1
            Dim maxC = 1
            For i = 0 To n - 1
                Dim fields = lines(i).Split(ChrW(9))
                maxC = Math.Max(maxC, fields.Length)
                For j = 0 To fields.Length - 1
                    Dim f = fields(j)
                    If f.Length >= 2 AndAlso f.StartsWith("""") AndAlso f.EndsWith("""") Then f = f.Substring(1, f.Length - 2).Replace("""""", """")
                    SetInput(Cell(FA.R1 + i, FA.C1 + j), f)
                Next
            Next
            If n > 0 Then
                Dim pasted As New Range(Ws, New Area(FA.R1, FA.C1, FA.R1 + n - 1, FA.C1 + maxC - 1))
                pasted.Select()
            End If
        End Sub
#End Region

#Region "Copy and paste"
        Public Function Copy(Optional Destination As Object = Nothing) As Object
            If TypeOf Destination Is Range Then
                CType(Destination, Range).PasteFrom(Me, XlPasteType.xlPasteAll, False)
            Else
                Ws.Book.AppRef.SetClip(Me, False)
            End If
            Return True
        End Function

        Public Function Cut(Optional Destination As Object = Nothing) As Object
            If TypeOf Destination Is Range Then
                CType(Destination, Range).PasteFrom(Me, XlPasteType.xlPasteAll, False)
                MoveCleanup(Me, CType(Destination, Range))
            Else
                Ws.Book.AppRef.SetClip(Me, True)
            End If
            Return True
        End Function

        Public Function PasteSpecial(Optional Paste As Object = Nothing, Optional Operation As Object = Nothing, Optional SkipBlanks As Object = Nothing, Optional Transpose As Object = Nothing) As Object
            Dim app = Ws.Book.AppRef
            If app.ClipSource Is Nothing Then
                Dim t As String = Nothing
                Try
                    t = System.Windows.Forms.Clipboard.GetText()
                Catch
                End Try
                If Not String.IsNullOrEmpty(t) Then PasteText(t)
                Return True
            End If
            ' The Operation argument, such as add or multiply, is ignored in this stub, so values
            ' always overwrite the destination. Excel combines them with what is already there.
            PasteFrom(app.ClipSource, Opt(Paste, XlPasteType.xlPasteAll), OptBool(Transpose, False), OptBool(SkipBlanks, False))
            Return True
        End Function

        Private Shared Sub MoveCleanup(src As Range, dest As Range)
            Dim s = src.FA
            Dim d = dest.FA
            For r = s.R1 To s.R2
                For c = s.C1 To s.C2
                    Dim dr = d.R1 + r - s.R1, dc = d.C1 + c - s.C1
                    If src.Ws Is dest.Ws AndAlso dr >= d.R1 AndAlso dr <= d.R1 + s.Rows - 1 AndAlso r >= d.R1 AndAlso r <= d.R1 + s.Rows - 1 AndAlso c >= d.C1 AndAlso c <= d.C1 + s.Cols - 1 Then Continue For
                    src.Cell(r, c).Clear(XLClearOptions.All)
                Next
            Next
        End Sub

        ''' <summary>Pastes a copied range at this range's first cell (all, values or formats).</summary>
        Friend Sub PasteFrom(src As Range, type As Integer, transpose As Boolean, Optional skipBlanks As Boolean = False)
            Dim s0 = src.FA
            Dim sx = If(s0.IsFullCols OrElse s0.IsFullRows, src.ReadArea(s0), New Area?(s0))
            Dim d0 = Me.FA
            If sx Is Nothing Then
                If type = XlPasteType.xlPasteAll OrElse type = XlPasteType.xlPasteValues Then
                    Dim e = New Area(d0.R1, d0.C1, d0.R1 + If(s0.IsFullRows, 0, s0.Rows - 1), d0.C1 + If(s0.IsFullCols, 0, s0.Cols - 1))
                    Dim empty = WriteArea(e)
                    If empty IsNot Nothing Then XLs.Range(empty.Value.R1, empty.Value.C1, empty.Value.R2, empty.Value.C2).Clear(XLClearOptions.Contents)
                End If
                Return
            End If
            Dim s = sx.Value
            ' The rows a copy carries: every area's rows, less those an active filter hides.
            Dim srcRows = src.CopyRows()
            Dim rows = srcRows.Count, cols = s.Cols
            Dim contiguous = rows = s.Rows AndAlso src.Areas_.Count = 1
            ' Snapshot first: source and destination may overlap.
            Dim vals(rows - 1, cols - 1) As XLCellValue
            Dim forms(rows - 1, cols - 1) As String
            Dim srcCells(rows - 1, cols - 1) As IXLCell
            For i = 0 To rows - 1
                For j = 0 To cols - 1
                    Dim c = src.Cell(srcRows(i), s.C1 + j)
                    srcCells(i, j) = c
                    vals(i, j) = SafeValue(c)
                    If c.HasFormula Then forms(i, j) = c.FormulaR1C1
                Next
            Next
            Dim pr = If(transpose, cols, rows), pc = If(transpose, rows, cols)
            If (type = XlPasteType.xlPasteAll OrElse type = XlPasteType.xlPasteAllUsingSourceTheme OrElse type = XlPasteType.xlPasteAllExceptBorders) AndAlso Not transpose AndAlso Not skipBlanks Then
                XLs.Range(d0.R1, d0.C1, d0.R1 + rows - 1, d0.C1 + cols - 1).Clear(XLClearOptions.Contents)
                If contiguous Then
                    src.Ws.XL.Range(s.R1, s.C1, s.R2, s.C2).CopyTo(Cell(d0.R1, d0.C1))
                Else
                    For i = 0 To rows - 1
                        src.Ws.XL.Range(srcRows(i), s.C1, srcRows(i), s.C2).CopyTo(Cell(d0.R1 + i, d0.C1))
                    Next
                End If
            Else
                For i = 0 To rows - 1
                    For j = 0 To cols - 1
                        Dim t = If(transpose, Cell(d0.R1 + j, d0.C1 + i), Cell(d0.R1 + i, d0.C1 + j))
                        Dim v = vals(i, j)
                        If skipBlanks AndAlso v.Type = XLDataType.Blank AndAlso forms(i, j) Is Nothing Then Continue For
                        Select Case type
                            ' In this stub xlPasteColumnWidths copies the whole cell style, and
                            ' widths follow only when whole columns were copied.
                            ' xlPasteValuesAndNumberFormats pastes values without their number
                            ' formats. Other types, such as comments or validation, fall to the
                            ' last case and paste formulas and styles. Excel pastes only the named
                            ' part in each case.
                            Case XlPasteType.xlPasteFormats, XlPasteType.xlPasteColumnWidths
                                t.Style = srcCells(i, j).Style
                            Case XlPasteType.xlPasteFormulas
                                If forms(i, j) IsNot Nothing Then t.FormulaR1C1 = forms(i, j) Else t.Value = v
                            Case XlPasteType.xlPasteValues, XlPasteType.xlPasteValuesAndNumberFormats
                                t.Value = v
                            Case Else
                                If forms(i, j) IsNot Nothing Then t.FormulaR1C1 = forms(i, j) Else t.Value = v
                                t.Style = srcCells(i, j).Style
                        End Select
                    Next
                Next
            End If
            If type = XlPasteType.xlPasteColumnWidths OrElse type = XlPasteType.xlPasteAll Then
                If s0.IsFullCols Then
                    For j = 0 To cols - 1
                        XLs.Column(d0.C1 + j).Width = src.Ws.XL.Column(s.C1 + j).Width
                    Next
                End If
            End If
            Dim app = Ws.Book.AppRef
            If app.ClipSource Is src AndAlso app.ClipIsCut Then
                MoveCleanup(src, Me)
                app.CutCopyMode = False
            End If
            Dim er = If(s0.IsFullCols AndAlso Not transpose, MaxRow, d0.R1 + pr - 1)
            Dim ec = If(s0.IsFullRows AndAlso Not transpose, MaxCol, d0.C1 + pc - 1)
            If Ws.Book.ActiveWs Is Ws Then
                Dim pasted As New Range(Ws, New Area(d0.R1, d0.C1, er, ec))
                Ws.SelectionRange = pasted
                Ws.ActiveCellRange = New Range(Ws, New Area(d0.R1, d0.C1, d0.R1, d0.C1))
            End If
        End Sub
#End Region

#Region "Insert and delete"
        Public Function Delete(Optional Shift As Object = Nothing) As Object
            Dim all = MergedAreas()
            If all.All(Function(x) x.IsFullRows) AndAlso Ws.FilterMode Then
                ' Under an applied auto filter only the rows it shows go; the rows it hides stay.
                Dim f = Ws.FilterArea.Value
                Dim shown As New List(Of Area)
                For Each a In all
                    Dim start = a.R1
                    For r = Math.Max(a.R1, f.R1 + 1) To Math.Min(a.R2, f.R2)
                        If Not XLs.Row(r).IsHidden Then Continue For
                        If r > start Then shown.Add(New Area(start, 1, r - 1, MaxCol))
                        start = r + 1
                    Next
                    If start <= a.R2 Then shown.Add(New Area(start, 1, a.R2, MaxCol))
                Next
                Dim gone = shown.Sum(Function(x) Math.Max(0, Math.Min(x.R2, f.R2) - Math.Max(x.R1, f.R1 + 1) + 1))
                Ws.FilterArea = New Area(f.R1, f.C1, f.R2 - gone, f.C2)
                all = shown
            End If
            ' Whole rows or columns past the last used one hold nothing to shift, so only the used part is deleted.
            If all.All(Function(x) x.IsFullRows) Then
                Dim lastRow = If(XLs.LastRowUsed(XLCellsUsedOptions.All)?.RowNumber(), 0)
                For Each a In all.OrderByDescending(Function(x) x.R1)
                    If a.R1 <= lastRow Then XLs.Rows(a.R1, Math.Min(a.R2, lastRow)).Delete()
                Next
            ElseIf all.All(Function(x) x.IsFullCols) Then
                Dim lastCol = If(XLs.LastColumnUsed(XLCellsUsedOptions.All)?.ColumnNumber(), 0)
                For Each a In all.OrderByDescending(Function(x) x.C1)
                    If a.C1 <= lastCol Then XLs.Columns(a.C1, Math.Min(a.C2, lastCol)).Delete()
                Next
            Else
                For Each a In all.OrderByDescending(Function(x) x.R1).ThenByDescending(Function(x) x.C1)
                    Dim up As Boolean
                    If IsMissing(Shift) Then up = a.Cols >= a.Rows Else up = (CInt(Shift) = XlDirection.xlUp)
                    XLs.Range(a.R1, a.C1, a.R2, a.C2).Delete(If(up, XLShiftDeletedCells.ShiftCellsUp, XLShiftDeletedCells.ShiftCellsLeft))
                Next
            End If
            Return True
        End Function

        Private Function MergedAreas() As List(Of Area)
            Dim l = Areas_.OrderBy(Function(x) x.R1).ThenBy(Function(x) x.C1).ToList()
            If l.All(Function(x) x.IsFullRows) Then
                Dim res As New List(Of Area)
                For Each a In l
                    If res.Count > 0 AndAlso a.R1 <= res(res.Count - 1).R2 + 1 Then
                        Dim p = res(res.Count - 1)
                        res(res.Count - 1) = New Area(p.R1, 1, Math.Max(p.R2, a.R2), MaxCol)
                    Else
                        res.Add(a)
                    End If
                Next
                Return res
            End If
            Return l
        End Function

        Public Function Insert(Optional Shift As Object = Nothing, Optional CopyOrigin As Object = Nothing) As Object
            Dim app = Ws.Book.AppRef
            If app.ClipSource IsNot Nothing AndAlso app.ClipIsCut Then
                InsertCut(app.ClipSource, Shift)
                Return True
            End If
            ' CopyOrigin is ignored in this stub, so inserted cells take whatever formatting
            ' ClosedXML gives them. Excel lets the caller choose whether formatting comes from
            ' above or left, or from below or right.
            For Each a In Areas_.OrderByDescending(Function(x) x.R1).ThenByDescending(Function(x) x.C1)
                If a.IsFullRows Then
                    XLs.Row(a.R1).InsertRowsAbove(a.Rows)
                ElseIf a.IsFullCols Then
                    XLs.Column(a.C1).InsertColumnsBefore(a.Cols)
                Else
                    Dim right As Boolean
                    If IsMissing(Shift) Then right = a.Rows > a.Cols Else right = (CInt(Shift) = XlDirection.xlToRight)
                    If right Then
                        XLs.Range(a.R1, a.C1, a.R2, a.C2).InsertColumnsBefore(a.Cols)
                    Else
                        XLs.Range(a.R1, a.C1, a.R2, a.C2).InsertRowsAbove(a.Rows)
                    End If
                End If
            Next
            Return True
        End Function

        ''' <summary>Insert with a cut pending (Excel's Insert Cut Cells): room of the cut block's size
        ''' opens here, the block moves into it, and the gap it leaves closes when it lies in the same
        ''' rows (shift right) or columns (shift down); elsewhere its cells are left empty.</summary>
        Private Sub InsertCut(src As Range, Shift As Object)
            Dim s = src.FA, d = FA
            Dim right As Boolean
            If s.IsFullCols OrElse s.IsFullRows Then
                right = s.IsFullCols
            ElseIf IsMissing(Shift) Then
                right = s.Rows > s.Cols
            Else
                right = (CInt(Shift) = XlDirection.xlToRight)
            End If
            Dim room = New Area(If(s.IsFullCols, 1, d.R1), If(s.IsFullRows, 1, d.C1), If(s.IsFullCols, MaxRow, d.R1 + s.Rows - 1), If(s.IsFullRows, MaxCol, d.C1 + s.Cols - 1))
            Ws.Book.AppRef.CutCopyMode = False
            Dim target As New Range(Ws, room)
            target.Insert(If(right, XlDirection.xlToRight, XlDirection.xlDown))
            ' The cut block shifted with the cells it lay among.
            Dim band = src.Ws Is Ws AndAlso If(right, s.R1 = room.R1 AndAlso s.R2 = room.R2, s.C1 = room.C1 AndAlso s.C2 = room.C2)
            Dim moved = s
            If band AndAlso right AndAlso s.C1 >= room.C1 Then moved = New Area(s.R1, s.C1 + room.Cols, s.R2, s.C2 + room.Cols)
            If band AndAlso Not right AndAlso s.R1 >= room.R1 Then moved = New Area(s.R1 + room.Rows, s.C1, s.R2 + room.Rows, s.C2)
            Dim cut As New Range(src.Ws, moved)
            target.PasteFrom(cut, XlPasteType.xlPasteAll, False)
            If Not band Then
                cut.ClearWith(XLClearOptions.All)
                Return
            End If
            cut.Delete(If(right, XlDirection.xlToLeft, XlDirection.xlUp))
            ' The moved cells end where the room was, less the gap closed before it.
            Dim back = If(moved.R1 < room.R1 AndAlso Not right, room.Rows, 0) + If(moved.C1 < room.C1 AndAlso right, room.Cols, 0)
            If back > 0 AndAlso Ws.Book.ActiveWs Is Ws Then
                Dim final As New Range(Ws, If(right, New Area(room.R1, room.C1 - back, room.R2, room.C2 - back), New Area(room.R1 - back, room.C1, room.R2 - back, room.C2)))
                final.Select()
            End If
        End Sub
#End Region

#Region "Fill"
        Public Function AutoFill(Destination As Object, Optional Type As Object = Nothing) As Object
            ' The Type argument, such as xlFillCopy, xlFillSeries or xlFillFormats, is ignored in
            ' this stub. FillFrom always decides between shifting formulas, continuing a number
            ' step and repeating.
            FillFrom(Me.FA, CType(Destination, Range).FA)
            Return True
        End Function

        Public Function FillDown() As Object
            Dim a = Me.FA
            If a.Rows > 1 Then FillFrom(New Area(a.R1, a.C1, a.R1, a.C2), a)
            Return True
        End Function

        Public Function FillRight() As Object
            Dim a = Me.FA
            If a.Cols > 1 Then FillFrom(New Area(a.R1, a.C1, a.R2, a.C1), a)
            Return True
        End Function

        ''' <summary>Extends the source block over the destination: formulas shift, numbers in a
        ''' block of two or more continue their step, anything else repeats.</summary>
        Private Sub FillFrom(s As Area, d As Area)
            Dim down = d.Rows > s.Rows OrElse d.R1 < s.R1
            If down Then
                For c = s.C1 To s.C2
                    Dim stepv As Double? = SeriesStep(Enumerable.Range(s.R1, s.Rows).Select(Function(r) Cell(r, c)).ToList())
                    For r = d.R1 To d.R2
                        If r >= s.R1 AndAlso r <= s.R2 Then Continue For
                        Dim k = ((r - s.R1) Mod s.Rows + s.Rows) Mod s.Rows
                        Dim src = Cell(s.R1 + k, c)
                        Dim t = Cell(r, c)
                        FillCell(src, t, stepv, r - (s.R1 + k), s.Rows, If(r > s.R2, r - s.R2, r - s.R1), s.R2, c, True)
                    Next
                Next
            Else
                For r = s.R1 To s.R2
                    Dim stepv As Double? = SeriesStep(Enumerable.Range(s.C1, s.Cols).Select(Function(c) Cell(r, c)).ToList())
                    For c = d.C1 To d.C2
                        If c >= s.C1 AndAlso c <= s.C2 Then Continue For
                        Dim k = ((c - s.C1) Mod s.Cols + s.Cols) Mod s.Cols
                        Dim src = Cell(r, s.C1 + k)
                        FillCell(src, Cell(r, c), stepv, c - (s.C1 + k), s.Cols, If(c > s.C2, c - s.C2, c - s.C1), s.C2, r, False)
                    Next
                Next
            End If
        End Sub

        Private Function SeriesStep(cells As List(Of IXLCell)) As Double?
            If cells.Count < 2 Then Return Nothing
            For Each c In cells
                If c.HasFormula OrElse SafeValue(c).Type <> XLDataType.Number Then Return Nothing
            Next
            Return (SafeValue(cells(cells.Count - 1)).GetNumber() - SafeValue(cells(0)).GetNumber()) / (cells.Count - 1)
        End Function

        Private Sub FillCell(src As IXLCell, t As IXLCell, stepv As Double?, offset As Integer, n As Integer, beyond As Integer, lastIdx As Integer, fixedIdx As Integer, down As Boolean)
            t.Style = src.Style
            If src.HasFormula Then
                t.FormulaR1C1 = src.FormulaR1C1
            ElseIf stepv.HasValue Then
                Dim last = SafeValue(If(down, Cell(lastIdx, fixedIdx), Cell(fixedIdx, lastIdx))).GetNumber()
                t.Value = last + stepv.Value * beyond
            Else
                t.Value = SafeValue(src)
            End If
        End Sub
#End Region

#Region "Find and replace"
        Public Function Find(What As Object, Optional After As Object = Nothing, Optional LookIn As Object = Nothing, Optional LookAt As Object = Nothing, Optional SearchOrder As Object = Nothing, Optional SearchDirection As Object = Nothing, Optional MatchCase As Object = Nothing, Optional MatchByte As Object = Nothing, Optional SearchFormat As Object = Nothing) As Range
            Dim app = Ws.Book.AppRef
            Dim prev = If(app.LastFind, New FindArgs())
            Dim fa As New FindArgs With {
                .What = If(What Is Nothing, "", If(TypeOf What Is Double, NumText(CDbl(What)), What.ToString())),
                .LookIn = If(IsMissing(LookIn), prev.LookIn, CInt(LookIn)),
                .Whole = If(IsMissing(LookAt), prev.Whole, CInt(LookAt) = XlLookAt.xlWhole),
                .ByColumns = If(IsMissing(SearchOrder), prev.ByColumns, CInt(SearchOrder) = XlSearchOrder.xlByColumns),
                .MatchCase = If(IsMissing(MatchCase), prev.MatchCase, CBool(MatchCase)),
                .Previous = Not IsMissing(SearchDirection) AndAlso CInt(SearchDirection) = XlSearchDirection.xlPrevious,
                .Scope = Me}
            app.LastFind = fa
            Return FindFrom(fa, If(TypeOf After Is Range, CType(After, Range), Nothing), fa.Previous)
        End Function

        Public Function FindNext(Optional After As Object = Nothing) As Range
            Dim fa = Ws.Book.AppRef.LastFind
            If fa Is Nothing Then Return Nothing
            Return FindFrom(fa, If(TypeOf After Is Range, CType(After, Range), Nothing), False)
        End Function

        Public Function FindPrevious(Optional After As Object = Nothing) As Range
            Dim fa = Ws.Book.AppRef.LastFind
            If fa Is Nothing Then Return Nothing
            Return FindFrom(fa, If(TypeOf After Is Range, CType(After, Range), Nothing), True)
        End Function

        Private Function FindFrom(fa As FindArgs, after As Range, backwards As Boolean) As Range
            Dim rx = WildcardRegex(fa.What, fa.Whole, fa.MatchCase)
            Dim hits As New List(Of IXLCell)
            For Each a0 In Areas_
                Dim x = ReadArea(a0)
                If x Is Nothing Then Continue For
                Dim a = x.Value
                For Each c In XLs.Range(a.R1, a.C1, a.R2, a.C2).CellsUsed(XLCellsUsedOptions.AllContents)
                    Dim text As String
                    If fa.LookIn = XlFindLookIn.xlFormulas AndAlso c.HasFormula Then
                        text = "=" & c.FormulaA1
                    ElseIf fa.LookIn = XlFindLookIn.xlValues Then
                        text = FormattedText(c)
                    Else
                        text = RawText(c)
                    End If
                    If rx.IsMatch(text) Then hits.Add(c)
                Next
            Next
            If hits.Count = 0 Then Return Nothing
            Dim key = Function(c As IXLCell) If(fa.ByColumns, CLng(c.Address.ColumnNumber) * (MaxRow + 1L) + c.Address.RowNumber, CLng(c.Address.RowNumber) * (MaxCol + 1L) + c.Address.ColumnNumber)
            hits = hits.OrderBy(key).ToList()
            Dim start As Long
            If after Is Nothing Then
                Dim b = Me.FA
                start = If(fa.ByColumns, CLng(b.C2) * (MaxRow + 1L) + b.R2, CLng(b.R2) * (MaxCol + 1L) + b.C2)
                If backwards Then start = If(fa.ByColumns, CLng(b.C1) * (MaxRow + 1L) + b.R1, CLng(b.R1) * (MaxCol + 1L) + b.C1)
                ' Excel starts after the range's last cell (before its first cell backwards), wrapping.
                If Not backwards Then
                    Dim first = hits(0)
                    Dim pick = hits.FirstOrDefault(Function(c) key(c) > start)
                    Return ToCellRange(If(pick, first))
                End If
            Else
                start = If(fa.ByColumns, CLng(after.FA.C1) * (MaxRow + 1L) + after.FA.R1, CLng(after.FA.R1) * (MaxCol + 1L) + after.FA.C1)
            End If
            If backwards Then
                Dim pick = hits.LastOrDefault(Function(c) key(c) < start)
                Return ToCellRange(If(pick, hits(hits.Count - 1)))
            Else
                Dim pick = hits.FirstOrDefault(Function(c) key(c) > start)
                Return ToCellRange(If(pick, hits(0)))
            End If
        End Function

        Private Function ToCellRange(c As IXLCell) As Range
            Return New Range(Ws, New Area(c.Address.RowNumber, c.Address.ColumnNumber, c.Address.RowNumber, c.Address.ColumnNumber))
        End Function

        ''' <summary>Replaces in constants (then read again as typed input) and in formulas.</summary>
        Public Function Replace(What As Object, Replacement As Object, Optional LookAt As Object = Nothing, Optional SearchOrder As Object = Nothing, Optional MatchCase As Object = Nothing, Optional MatchByte As Object = Nothing, Optional SearchFormat As Object = Nothing, Optional ReplaceFormat As Object = Nothing) As Boolean
            Dim w = If(What Is Nothing, "", If(TypeOf What Is Double, NumText(CDbl(What)), What.ToString()))
            If w = "" Then Return False
            Dim repl = If(Replacement Is Nothing, "", Replacement.ToString())
            Dim whole = Not IsMissing(LookAt) AndAlso CInt(LookAt) = XlLookAt.xlWhole
            Dim mc = OptBool(MatchCase, False)
            Dim rx = WildcardRegex(w, whole, mc)
            Dim lit = repl.Replace("$", "$$")
            ' Replace neither reads nor stores the last search settings in this stub, so an
            ' omitted LookAt means part and an omitted MatchCase means False. Excel remembers
            ' LookAt, SearchOrder, MatchCase and MatchByte between calls. SearchOrder, MatchByte
            ' and the format arguments have no effect here.
            For Each a0 In Areas_
                Dim x = ReadArea(a0)
                If x Is Nothing Then Continue For
                Dim a = x.Value
                For Each c In XLs.Range(a.R1, a.C1, a.R2, a.C2).CellsUsed(XLCellsUsedOptions.AllContents).ToList()
                    If c.HasFormula Then
                        Dim f = "=" & c.FormulaA1
                        If Not rx.IsMatch(f) Then Continue For
                        Dim nf = If(whole, repl, rx.Replace(f, lit))
                        SetInput(c, nf)
                    Else
                        Dim t = RawText(c)
                        If Not rx.IsMatch(t) Then Continue For
                        Dim nt = If(whole, repl, rx.Replace(t, lit))
                        SetInput(c, nt)
                    End If
                Next
            Next
            Return True
        End Function
#End Region

#Region "Filter, special cells, sort"
        ''' <summary>No arguments: switches the auto filter on (over this range or its region) or off.
        ''' Field/Criteria: filters that column of the filter range, hiding rows that fail.</summary>
        Public Function AutoFilter(Optional Field As Object = Nothing, Optional Criteria1 As Object = Nothing, Optional [Operator] As Object = Nothing, Optional Criteria2 As Object = Nothing, Optional VisibleDropDown As Object = Nothing, Optional SubField As Object = Nothing) As Object
            If IsMissing(Field) Then
                If Ws.FilterArea IsNot Nothing Then
                    Ws.RemoveFilter()
                Else
                    Ws.FilterArea = FilterAreaOf()
                End If
                Return True
            End If
            If Ws.FilterArea Is Nothing Then Ws.FilterArea = FilterAreaOf()
            Dim f = CInt(Field)
            If IsMissing(Criteria1) AndAlso IsMissing([Operator]) Then
                Ws.FilterCriteria.Remove(f)
            Else
                ' Apart from xlOr and xlFilterCellColor, every operator is treated as xlAnd in
                ' this stub. For example, xlTop10Items with 5 filters for cells equal to 5, not
                ' the top five. VisibleDropDown and SubField are ignored.
                Dim op = Opt([Operator], XlAutoFilterOperator.xlAnd)
                Dim p1 = Criterion(Criteria1, op)
                Dim p2 = If(IsMissing(Criteria2), Nothing, Criterion(Criteria2, op))
                If p2 Is Nothing Then
                    Ws.FilterCriteria(f) = p1
                ElseIf op = XlAutoFilterOperator.xlOr Then
                    Ws.FilterCriteria(f) = Function(c) p1(c) OrElse p2(c)
                Else
                    Ws.FilterCriteria(f) = Function(c) p1(c) AndAlso p2(c)
                End If
            End If
            Ws.ApplyFilter()
            Return True
        End Function

        Private Function FilterAreaOf() As Area
            ' A single cell or a header row alone filters its whole region.
            Dim a = If(FA.Rows = 1, CurrentRegion.FA, FA)
            Dim x = ReadArea(a)
            If x Is Nothing Then Return a
            Return x.Value
        End Function

        Private Shared Function Criterion(crit As Object, op As Integer) As Func(Of IXLCell, Boolean)
            If op = XlAutoFilterOperator.xlFilterCellColor Then
                Dim col = CLng(crit)
                Return Function(c) FromXLColor(c.Style.Fill.BackgroundColor) = col
            End If
            If TypeOf crit Is Array Then
                Dim items = CType(crit, Array).Cast(Of Object)().Select(Function(o) If(o Is Nothing, "", o.ToString().TrimStart("="c))).ToList()
                Return Function(c) items.Any(Function(it) String.Equals(it, FormattedText(c), StringComparison.OrdinalIgnoreCase))
            End If
            Dim s = If(crit Is Nothing, "", If(TypeOf crit Is Double, NumText(CDbl(crit)), crit.ToString()))
            Dim cmp = "="
            For Each p In {">=", "<=", "<>", "=", ">", "<"}
                If s.StartsWith(p) Then cmp = p : s = s.Substring(p.Length) : Exit For
            Next
            If s = "" Then
                If cmp = "<>" Then Return Function(c) Not IsBlank(c)
                Return Function(c) IsBlank(c)
            End If
            Dim num As Double
            Dim isNum = Double.TryParse(s, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, num)
            Dim rx = WildcardRegex(s, True, False)
            Select Case cmp
                Case "=" : Return Function(c) rx.IsMatch(FormattedText(c)) OrElse rx.IsMatch(RawText(c))
                Case "<>" : Return Function(c) Not (rx.IsMatch(FormattedText(c)) OrElse rx.IsMatch(RawText(c)))
            End Select
            Return Function(c)
                       Dim v = SafeValue(c)
                       Dim order As Integer
                       If isNum Then
                           If v.Type <> XLDataType.Number AndAlso v.Type <> XLDataType.DateTime Then Return False
                           Dim d = If(v.Type = XLDataType.Number, v.GetNumber(), v.GetDateTime().ToOADate())
                           order = d.CompareTo(num)
                       Else
                           If v.Type <> XLDataType.Text Then Return False
                           order = String.Compare(v.GetText(), s, StringComparison.OrdinalIgnoreCase)
                       End If
                       Select Case cmp
                           Case ">" : Return order > 0
                           Case ">=" : Return order >= 0
                           Case "<" : Return order < 0
                           Case Else : Return order <= 0
                       End Select
                   End Function
        End Function

        ''' <summary>Unique:=True in place hides the rows that repeat an earlier row.</summary>
        Public Function AdvancedFilter(Action As Object, Optional CriteriaRange As Object = Nothing, Optional CopyToRange As Object = Nothing, Optional Unique As Object = Nothing) As Object
            ' Action, CriteriaRange and CopyToRange are ignored in this stub. The only effect is
            ' to mark the filter area and, with Unique, hide repeated rows in place. Excel applies
            ' the criteria and can copy the result elsewhere.
            Dim x = ReadArea(FA)
            If x Is Nothing Then Return True
            Dim a = x.Value
            Ws.FilterArea = a
            If OptBool(Unique, False) Then
                Dim seen As New HashSet(Of String)
                For r = a.R1 + 1 To a.R2
                    Dim key = String.Join(ChrW(1), Enumerable.Range(a.C1, a.Cols).Select(Function(c) RawText(Cell(r, c))))
                    If seen.Add(key) Then XLs.Row(r).Unhide() Else XLs.Row(r).Hide()
                Next
            End If
            Return True
        End Function

        Public Function SpecialCells(Type As Object, Optional Value As Object = Nothing) As Range
            Dim res As New List(Of Area)
            ' Only the last-cell, visible, blank, formula and constant types find anything in this
            ' stub, and the Value argument, such as numbers only, is ignored. Any other type, such
            ' as comments, finds nothing and so raises "No cells were found."
            Select Case CInt(Type)
                Case XlCellType.xlCellTypeLastCell
                    Dim u = Ws.UsedArea()
                    Dim r = If(u Is Nothing, 1, u.Value.R2), c = If(u Is Nothing, 1, u.Value.C2)
                    res.Add(New Area(r, c, r, c))
                Case XlCellType.xlCellTypeVisible
                    For Each a0 In Areas_
                        Dim a = If(a0.IsFullCols OrElse a0.Rows > 100000, New Area(a0.R1, a0.C1, Math.Max(a0.R1, Math.Min(a0.R2, Ws.LastRow())), a0.C2), a0)
                        Dim start = -1
                        For r = a.R1 To a.R2 + 1
                            Dim vis = r <= a.R2 AndAlso Not XLs.Row(r).IsHidden
                            If vis AndAlso start < 0 Then start = r
                            If Not vis AndAlso start >= 0 Then
                                res.Add(New Area(start, a.C1, r - 1, a.C2))
                                start = -1
                            End If
                        Next
                    Next
                Case Else
                    Dim t = CInt(Type)
                    For Each a0 In Areas_
                        Dim x = ReadArea(a0)
                        If x Is Nothing Then Continue For
                        Dim a = x.Value
                        For r = a.R1 To a.R2
                            Dim start = -1
                            For c = a.C1 To a.C2 + 1
                                Dim hit = False
                                If c <= a.C2 Then
                                    Dim cell = Me.Cell(r, c)
                                    Select Case t
                                        Case XlCellType.xlCellTypeBlanks : hit = IsBlank(cell)
                                        Case XlCellType.xlCellTypeFormulas : hit = cell.HasFormula
                                        Case XlCellType.xlCellTypeConstants : hit = Not cell.HasFormula AndAlso Not IsBlank(cell)
                                    End Select
                                End If
                                If hit AndAlso start < 0 Then start = c
                                If Not hit AndAlso start >= 0 Then
                                    res.Add(New Area(r, start, r, c - 1))
                                    start = -1
                                End If
                            Next
                        Next
                    Next
            End Select
            If res.Count = 0 Then Throw ComException("No cells were found.")
            Return New Range(Ws, res)
        End Function

        Public Function Sort(Optional Key1 As Object = Nothing, Optional Order1 As Object = Nothing, Optional Key2 As Object = Nothing, Optional Type As Object = Nothing, Optional Order2 As Object = Nothing, Optional Key3 As Object = Nothing, Optional Order3 As Object = Nothing, Optional Header As Object = Nothing, Optional OrderCustom As Object = Nothing, Optional MatchCase As Object = Nothing, Optional Orientation As Object = Nothing, Optional SortMethod As Object = Nothing, Optional DataOption1 As Object = Nothing, Optional DataOption2 As Object = Nothing, Optional DataOption3 As Object = Nothing) As Object
            Dim keys As New List(Of SortKey)
            For Each kv In {Tuple.Create(Key1, Order1), Tuple.Create(Key2, Order2), Tuple.Create(Key3, Order3)}
                If IsMissing(kv.Item1) Then Continue For
                Dim kr = If(TypeOf kv.Item1 Is Range, CType(kv.Item1, Range), Ws.Range(kv.Item1))
                keys.Add(New SortKey With {.Column = kr.FA.C1, .Descending = Opt(kv.Item2, 1) = XlSortOrder.xlDescending})
            Next
            ' Type, OrderCustom, Orientation, SortMethod and the DataOption arguments are ignored
            ' in this stub, so rows are always reordered by plain value. Excel can sort columns
            ' left to right, by a custom list, or with text treated as numbers.
            SortArea(Ws, FA, keys, Opt(Header, XlYesNoGuess.xlNo), OptBool(MatchCase, False))
            Return True
        End Function

        Friend Shared Sub SortArea(ws As Worksheet, a0 As Area, keys As List(Of SortKey), header As Integer, matchCase As Boolean)
            Dim rng As New Range(ws, a0)
            Dim x = rng.ReadArea(a0)
            If x Is Nothing OrElse keys.Count = 0 Then Return
            Dim a = x.Value
            Dim hasHeader = header = XlYesNoGuess.xlYes
            If header = XlYesNoGuess.xlGuess AndAlso a.Rows > 1 Then
                hasHeader = Enumerable.Range(a.C1, a.Cols).All(Function(c) SafeValue(ws.XL.Cell(a.R1, c)).Type = XLDataType.Text) AndAlso
                            Not Enumerable.Range(a.C1, a.Cols).All(Function(c) SafeValue(ws.XL.Cell(a.R1 + 1, c)).Type = XLDataType.Text)
            End If
            Dim r1 = a.R1 + If(hasHeader, 1, 0)
            If r1 >= a.R2 Then Return
            Dim data = ws.XL.Range(r1, a.C1, a.R2, a.C2)
            data.SortColumns.Clear()
            For Each k In keys
                If k.Column < a.C1 OrElse k.Column > a.C2 Then Continue For
                data.SortColumns.Add(k.Column - a.C1 + 1, If(k.Descending, ClosedXML.Excel.XLSortOrder.Descending, ClosedXML.Excel.XLSortOrder.Ascending), True, matchCase)
            Next
            data.Sort()
        End Sub
#End Region

#Region "Layout and format"
        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(Me)
            End Get
        End Property

        Public ReadOnly Property Borders(Optional Index As Object = Nothing) As Object
            Get
                Dim b As New Borders(Me)
                If IsMissing(Index) Then Return b
                Return b.Item(Index)
            End Get
        End Property

        Public ReadOnly Property Hyperlinks As Hyperlinks
            Get
                Return New Hyperlinks(Ws)
            End Get
        End Property

        Public ReadOnly Property SparklineGroups As SparklineGroups
            Get
                Return New SparklineGroups(Me)
            End Get
        End Property

        Public Property HorizontalAlignment As Object
            Get
                Return FromXLHAlign(FirstStyle.Alignment.Horizontal)
            End Get
            Set(v As Object)
                Dim h = ToXLHAlign(v)
                ForStyle(Sub(st) st.Alignment.Horizontal = h)
            End Set
        End Property

        Public Property VerticalAlignment As Object
            Get
                Return FromXLVAlign(FirstStyle.Alignment.Vertical)
            End Get
            Set(v As Object)
                Dim h = ToXLVAlign(v)
                ForStyle(Sub(st) st.Alignment.Vertical = h)
            End Set
        End Property

        Public Property WrapText As Object
            Get
                Return FirstStyle.Alignment.WrapText
            End Get
            Set(v As Object)
                Dim b = CBool(v)
                ForStyle(Sub(st) st.Alignment.WrapText = b)
            End Set
        End Property

        Public Property ShrinkToFit As Object
            Get
                Return FirstStyle.Alignment.ShrinkToFit
            End Get
            Set(v As Object)
                Dim b = CBool(v)
                ForStyle(Sub(st) st.Alignment.ShrinkToFit = b)
            End Set
        End Property

        Public Property IndentLevel As Object
            Get
                Return FirstStyle.Alignment.Indent
            End Get
            Set(v As Object)
                Dim n = CInt(v)
                ForStyle(Sub(st) st.Alignment.Indent = n)
            End Set
        End Property

        Public Function InsertIndent(InsertAmount As Object) As Object
            Dim n = Math.Max(0, CInt(IndentLevel) + CInt(InsertAmount))
            IndentLevel = n
            Return True
        End Function

        Public Property Orientation As Object
            Get
                ' The stored rotation is returned unchanged in this stub, so a value set as -45
                ' reads back as 135. Excel returns -45, and returns its named constants for
                ' vertical text.
                Return FirstStyle.Alignment.TextRotation
            End Get
            Set(v As Object)
                Dim n = CInt(v)
                ' Excel's named constants xlHorizontal, xlVertical, xlUpward and xlDownward lie
                ' outside -90 to 90, so this stub silently ignores them.
                If n >= -90 AndAlso n <= 90 Then
                    Dim deg = If(n < 0, 90 - n, n)
                    ForStyle(Sub(st) st.Alignment.TextRotation = deg)
                End If
            End Set
        End Property

        ''' <summary>
        ''' These four values live on this Range object and never reach the cells in this stub.
        ''' Setting Locked or FormulaHidden changes nothing in the workbook, and a new Range reads
        ''' the defaults again. In Excel they are cell properties.
        ''' </summary>
        Public Property ReadingOrder As Object = XlReadingOrder.xlContext
        Public Property AddIndent As Object = False
        Public Property Locked As Object = True
        Public Property FormulaHidden As Object = False

        Public Property MergeCells As Object
            Get
                Return Cell(FA.R1, FA.C1).IsMerged()
            End Get
            Set(v As Object)
                If CBool(v) Then Merge() Else UnMerge()
            End Set
        End Property

        Public Function Merge(Optional Across As Object = Nothing) As Object
            For Each a In Areas_
                If OptBool(Across, False) Then
                    For r = a.R1 To a.R2
                        XLs.Range(r, a.C1, r, a.C2).Merge()
                    Next
                Else
                    XLs.Range(a.R1, a.C1, a.R2, a.C2).Merge()
                End If
            Next
            Return True
        End Function

        Public Function UnMerge() As Object
            For Each a In Areas_
                For Each m In XLs.MergedRanges.Where(Function(mr) mr.RangeAddress.FirstAddress.RowNumber <= a.R2 AndAlso mr.RangeAddress.LastAddress.RowNumber >= a.R1 AndAlso mr.RangeAddress.FirstAddress.ColumnNumber <= a.C2 AndAlso mr.RangeAddress.LastAddress.ColumnNumber >= a.C1).ToList()
                    m.Unmerge()
                Next
            Next
            Return True
        End Function

        Public Property ColumnWidth As Object
            Get
                Return XLs.Column(FA.C1).Width
            End Get
            Set(v As Object)
                Dim w = CDbl(v)
                For Each c In ColumnSpan()
                    XLs.Column(c).Width = w
                Next
            End Set
        End Property

        Public Property RowHeight As Object
            Get
                Return XLs.Row(FA.R1).Height
            End Get
            Set(v As Object)
                Dim h = CDbl(v)
                For Each r In RowSpan()
                    XLs.Row(r).Height = h
                Next
            End Set
        End Property

        Public Property Hidden As Object
            Get
                If FA.IsFullCols AndAlso Not FA.IsFullRows Then Return XLs.Column(FA.C1).IsHidden
                Return XLs.Row(FA.R1).IsHidden
            End Get
            Set(v As Object)
                Dim h = CBool(v)
                ' This stub hides whole rows even when the range covers only some columns of them.
                ' Excel raises an error when Hidden is set on a range that is not whole rows or
                ' whole columns.
                If FA.IsFullCols AndAlso Not FA.IsFullRows OrElse Kind = RangeKind.Columns Then
                    For Each c In ColumnSpan()
                        If h Then XLs.Column(c).Hide() Else XLs.Column(c).Unhide()
                    Next
                Else
                    For Each r In RowSpan()
                        If h Then XLs.Row(r).Hide() Else XLs.Row(r).Unhide()
                    Next
                End If
            End Set
        End Property

        Private Function ColumnSpan() As IEnumerable(Of Integer)
            Dim res As New SortedSet(Of Integer)
            For Each a In Areas_
                Dim c2 = If(a.IsFullRows, Math.Max(a.C1, Ws.LastCol()), a.C2)
                For c = a.C1 To c2
                    res.Add(c)
                Next
            Next
            Return res
        End Function

        Private Function RowSpan() As IEnumerable(Of Integer)
            Dim res As New SortedSet(Of Integer)
            For Each a In Areas_
                Dim r2 = If(a.IsFullCols, Math.Max(a.R1, Ws.LastRow()), a.R2)
                For r = a.R1 To r2
                    res.Add(r)
                Next
            Next
            Return res
        End Function

        Public Function AutoFit() As Object
            For Each a In Areas_
                If Kind = RangeKind.Rows OrElse (a.IsFullRows AndAlso Not a.IsFullCols) Then
                    For Each r In RowSpan()
                        XLs.Row(r).ClearHeight()
                    Next
                Else
                    Dim x = ReadArea(a)
                    If x Is Nothing Then Continue For
                    For c = x.Value.C1 To x.Value.C2
                        Try
                            If a.IsFullCols Then XLs.Column(c).AdjustToContents() Else XLs.Column(c).AdjustToContents(x.Value.R1, x.Value.R2)
                        Catch
                        End Try
                    Next
                End If
            Next
            Return True
        End Function

        Private Shared Function ColPoints(w As Double) As Double
            Return Math.Round((w * 7 + 5) * 0.75, 2)
        End Function

        Public ReadOnly Property Left As Object
            Get
                Dim s = 0.0
                For c = 1 To FA.C1 - 1
                    s += ColPoints(XLs.Column(c).Width)
                Next
                Return s
            End Get
        End Property

        Public ReadOnly Property Top As Object
            Get
                Dim s = 0.0
                ' Top stops after 100000 rows, Width after 1001 columns and Height after 100001
                ' rows. The point sizes come from a fixed pixel formula. Excel measures every row
                ' and column with the actual font.
                For r = 1 To Math.Min(FA.R1 - 1, 100000)
                    s += XLs.Row(r).Height
                Next
                Return s
            End Get
        End Property

        Public ReadOnly Property Width As Object
            Get
                Dim s = 0.0
                For c = FA.C1 To Math.Min(FA.C2, FA.C1 + 1000)
                    s += ColPoints(XLs.Column(c).Width)
                Next
                Return s
            End Get
        End Property

        Public ReadOnly Property Height As Object
            Get
                Dim s = 0.0
                For r = FA.R1 To Math.Min(FA.R2, FA.R1 + 100000)
                    s += XLs.Row(r).Height
                Next
                Return s
            End Get
        End Property

        ''' <summary>Splits the first column's text into columns at the chosen delimiters.</summary>
        Public Function TextToColumns(Optional Destination As Object = Nothing, Optional DataType As Object = Nothing, Optional TextQualifier As Object = Nothing, Optional ConsecutiveDelimiter As Object = Nothing, Optional Tab As Object = Nothing, Optional Semicolon As Object = Nothing, Optional Comma As Object = Nothing, Optional Space As Object = Nothing, Optional Other As Object = Nothing, Optional OtherChar As Object = Nothing, Optional FieldInfo As Object = Nothing, Optional DecimalSeparator As Object = Nothing, Optional ThousandsSeparator As Object = Nothing, Optional TrailingMinusNumbers As Object = Nothing) As Object
            Dim seps As New List(Of Char)
            If OptBool(Tab, False) Then seps.Add(ChrW(9))
            If OptBool(Semicolon, False) Then seps.Add(";"c)
            If OptBool(Comma, False) Then seps.Add(","c)
            If OptBool(Space, False) Then seps.Add(" "c)
            If OptBool(Other, False) AndAlso Not IsMissing(OtherChar) AndAlso CStr(OtherChar) <> "" Then seps.Add(CStr(OtherChar)(0))
            Dim dest = If(TypeOf Destination Is Range, CType(Destination, Range).FA, FA)
            Dim x = ReadArea(FA)
            If x Is Nothing Then Return True
            Dim consecutive = OptBool(ConsecutiveDelimiter, False)
            For r = x.Value.R1 To x.Value.R2
                Dim t = RawText(Cell(r, FA.C1))
                ' Fields are split at every delimiter before quotes are stripped in this stub, so
                ' a delimiter inside a quoted field still splits it. DataType fixed width and
                ' FieldInfo are ignored. Excel keeps quoted delimiters inside their field.
                Dim parts = If(seps.Count = 0, New String() {t}, t.Split(seps.ToArray(), If(consecutive, StringSplitOptions.RemoveEmptyEntries, StringSplitOptions.None)))
                For j = 0 To parts.Length - 1
                    Dim p = parts(j)
                    If Opt(TextQualifier, 1) = XlTextQualifier.xlTextQualifierDoubleQuote AndAlso p.Length >= 2 AndAlso p.StartsWith("""") AndAlso p.EndsWith("""") Then p = p.Substring(1, p.Length - 2)
                    SetInput(Cell(dest.R1 + r - x.Value.R1, dest.C1 + j), p)
                Next
            Next
            Return True
        End Function
#End Region

        ' A range used as a value (late-bound "If ws.Cells(r, c) = x", "s = ws.Cells(r, c)") stands
        ' for its first cell's Value, as the default member does through COM.
        Private Shared Function V(o As Object) As Object
            Return If(TypeOf o Is Range, CType(o, Range).ScalarValue(), o)
        End Function
        Public Shared Operator =(a As Range, b As Object) As Boolean
            Return CBool(Operators.CompareObjectEqual(V(a), V(b), False))
        End Operator
        Public Shared Operator =(a As Object, b As Range) As Boolean
            Return CBool(Operators.CompareObjectEqual(V(a), V(b), False))
        End Operator
        Public Shared Operator <>(a As Range, b As Object) As Boolean
            Return CBool(Operators.CompareObjectNotEqual(V(a), V(b), False))
        End Operator
        Public Shared Operator <>(a As Object, b As Range) As Boolean
            Return CBool(Operators.CompareObjectNotEqual(V(a), V(b), False))
        End Operator
        Public Shared Operator <(a As Range, b As Object) As Boolean
            Return CBool(Operators.CompareObjectLess(V(a), V(b), False))
        End Operator
        Public Shared Operator <(a As Object, b As Range) As Boolean
            Return CBool(Operators.CompareObjectLess(V(a), V(b), False))
        End Operator
        Public Shared Operator >(a As Range, b As Object) As Boolean
            Return CBool(Operators.CompareObjectGreater(V(a), V(b), False))
        End Operator
        Public Shared Operator >(a As Object, b As Range) As Boolean
            Return CBool(Operators.CompareObjectGreater(V(a), V(b), False))
        End Operator
        Public Shared Operator <=(a As Range, b As Object) As Boolean
            Return CBool(Operators.CompareObjectLessEqual(V(a), V(b), False))
        End Operator
        Public Shared Operator <=(a As Object, b As Range) As Boolean
            Return CBool(Operators.CompareObjectLessEqual(V(a), V(b), False))
        End Operator
        Public Shared Operator >=(a As Range, b As Object) As Boolean
            Return CBool(Operators.CompareObjectGreaterEqual(V(a), V(b), False))
        End Operator
        Public Shared Operator >=(a As Object, b As Range) As Boolean
            Return CBool(Operators.CompareObjectGreaterEqual(V(a), V(b), False))
        End Operator
        Public Shared Operator +(a As Range, b As Object) As Object
            Return Operators.AddObject(V(a), V(b))
        End Operator
        Public Shared Operator +(a As Object, b As Range) As Object
            Return Operators.AddObject(V(a), V(b))
        End Operator
        Public Shared Operator -(a As Range, b As Object) As Object
            Return Operators.SubtractObject(V(a), V(b))
        End Operator
        Public Shared Operator -(a As Object, b As Range) As Object
            Return Operators.SubtractObject(V(a), V(b))
        End Operator
        Public Shared Operator &(a As Range, b As Object) As Object
            Return Operators.ConcatenateObject(V(a), V(b))
        End Operator
        Public Shared Operator &(a As Object, b As Range) As Object
            Return Operators.ConcatenateObject(V(a), V(b))
        End Operator

        Public Shared Operator =(a As Range, b As Range) As Boolean
            Return CBool(Operators.CompareObjectEqual(V(a), V(b), False))
        End Operator
        Public Shared Operator <>(a As Range, b As Range) As Boolean
            Return CBool(Operators.CompareObjectNotEqual(V(a), V(b), False))
        End Operator
        Public Shared Operator <(a As Range, b As Range) As Boolean
            Return CBool(Operators.CompareObjectLess(V(a), V(b), False))
        End Operator
        Public Shared Operator >(a As Range, b As Range) As Boolean
            Return CBool(Operators.CompareObjectGreater(V(a), V(b), False))
        End Operator
        Public Shared Operator <=(a As Range, b As Range) As Boolean
            Return CBool(Operators.CompareObjectLessEqual(V(a), V(b), False))
        End Operator
        Public Shared Operator >=(a As Range, b As Range) As Boolean
            Return CBool(Operators.CompareObjectGreaterEqual(V(a), V(b), False))
        End Operator
        Public Shared Operator +(a As Range, b As Range) As Object
            Return Operators.AddObject(V(a), V(b))
        End Operator
        Public Shared Operator -(a As Range, b As Range) As Object
            Return Operators.SubtractObject(V(a), V(b))
        End Operator
        Public Shared Operator &(a As Range, b As Range) As Object
            Return Operators.ConcatenateObject(V(a), V(b))
        End Operator

        Private Function Conv() As IConvertible
            Dim v = ScalarValue()
            Return If(v Is Nothing, CType("", IConvertible), CType(v, IConvertible))
        End Function
        Public Function GetTypeCode() As TypeCode Implements IConvertible.GetTypeCode
            Dim v = ScalarValue()
            Return If(v Is Nothing, TypeCode.Empty, Type.GetTypeCode(v.GetType()))
        End Function
        Private Function ToBoolean(p As IFormatProvider) As Boolean Implements IConvertible.ToBoolean
            Return Conv().ToBoolean(p)
        End Function
        Private Function ToChar(p As IFormatProvider) As Char Implements IConvertible.ToChar
            Return Conv().ToChar(p)
        End Function
        Private Function ToSByte(p As IFormatProvider) As SByte Implements IConvertible.ToSByte
            Return Conv().ToSByte(p)
        End Function
        Private Function ToByte(p As IFormatProvider) As Byte Implements IConvertible.ToByte
            Return Conv().ToByte(p)
        End Function
        Private Function ToInt16(p As IFormatProvider) As Short Implements IConvertible.ToInt16
            Return Conv().ToInt16(p)
        End Function
        Private Function ToUInt16(p As IFormatProvider) As UShort Implements IConvertible.ToUInt16
            Return Conv().ToUInt16(p)
        End Function
        Private Function ToInt32(p As IFormatProvider) As Integer Implements IConvertible.ToInt32
            Return Conv().ToInt32(p)
        End Function
        Private Function ToUInt32(p As IFormatProvider) As UInteger Implements IConvertible.ToUInt32
            Return Conv().ToUInt32(p)
        End Function
        Private Function ToInt64(p As IFormatProvider) As Long Implements IConvertible.ToInt64
            Return Conv().ToInt64(p)
        End Function
        Private Function ToUInt64(p As IFormatProvider) As ULong Implements IConvertible.ToUInt64
            Return Conv().ToUInt64(p)
        End Function
        Private Function ToSingle(p As IFormatProvider) As Single Implements IConvertible.ToSingle
            Return Conv().ToSingle(p)
        End Function
        Private Function ToDouble(p As IFormatProvider) As Double Implements IConvertible.ToDouble
            Return Conv().ToDouble(p)
        End Function
        Private Function ToDecimal(p As IFormatProvider) As Decimal Implements IConvertible.ToDecimal
            Return Conv().ToDecimal(p)
        End Function
        Private Function ToDateTime(p As IFormatProvider) As Date Implements IConvertible.ToDateTime
            Return Conv().ToDateTime(p)
        End Function
        Private Function ToString1(p As IFormatProvider) As String Implements IConvertible.ToString
            Return Conv().ToString(p)
        End Function
        Private Function ToType(t As Type, p As IFormatProvider) As Object Implements IConvertible.ToType
            Return Conv().ToType(t, p)
        End Function

        Public Overrides Function ToString() As String
            Dim v = ScalarValue()
            Return If(v Is Nothing, "", v.ToString())
        End Function
    End Class

    Friend Class SortKey
        Public Column As Integer
        Public Descending As Boolean
    End Class

    Friend Class FindArgs
        Public What As String = ""
        Public LookIn As Integer = XlFindLookIn.xlFormulas
        Public Whole As Boolean
        Public ByColumns As Boolean
        Public MatchCase As Boolean
        Public Previous As Boolean
        Public Scope As Range
    End Class

End Namespace
