' Stand-in for Excel's Worksheet object (Microsoft.Office.Interop.Excel): one ClosedXML sheet plus
' the sheet's selection, active cell, auto filter, query tables, charts and pivot tables.
Imports System.Collections.Generic
Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    Public Class Worksheet
        Friend ReadOnly Book As Workbook
        Friend ReadOnly XL As IXLWorksheet
        Friend SelectionRange As Range
        Friend ActiveCellRange As Range
        Friend SelectedObject As Object
        Friend ActiveChartObj As Chart
        Friend FilterArea As Area?
        Friend ReadOnly FilterCriteria As New Dictionary(Of Integer, Func(Of IXLCell, Boolean))
        Friend ReadOnly QueryTableList As New List(Of QueryTable)
        Friend ReadOnly ChartList As New List(Of ChartObject)
        Friend ReadOnly PivotList As New List(Of PivotTable)
        Friend ReadOnly SparkList As New List(Of SparklineGroup)
        Friend FilterSort As Sort
        Friend SplitRow, SplitColumn As Integer
        Friend Frozen As Boolean
        Private _sort As Sort
        Private _tab As Tab

        Friend Sub New(book As Workbook, xl As IXLWorksheet)
            Me.Book = book
            Me.XL = xl
            SelectionRange = New Range(Me, New Area(1, 1, 1, 1))
            ActiveCellRange = SelectionRange
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return Book.Application
            End Get
        End Property

        Public ReadOnly Property Parent As Object
            Get
                Return Book
            End Get
        End Property

        Public Property Name As String
            Get
                Return XL.Name
            End Get
            Set(value As String)
                If value Is Nothing OrElse value.Trim() = "" OrElse value.Length > 31 OrElse value.IndexOfAny("[]:*?/\".ToCharArray()) >= 0 Then
                    Throw ComException("You typed an invalid name for a sheet or chart.")
                End If
                If String.Equals(XL.Name, value, StringComparison.Ordinal) Then Return
                For Each s In Book.XL.Worksheets
                    If s IsNot XL AndAlso String.Equals(s.Name, value, StringComparison.OrdinalIgnoreCase) Then Throw ComException("That name is already taken. Try a different one.")
                Next
                XL.Name = value
            End Set
        End Property

        ''' <summary>
        ''' CodeName can be assigned here, while in Excel it is read-only and follows the name of
        ''' the sheet's code module.
        ''' </summary>
        Public Property CodeName As String = ""

        Public ReadOnly Property Index As Integer
            Get
                Return XL.Position
            End Get
        End Property

        Public Property Visible As Object
            Get
                Select Case XL.Visibility
                    Case XLWorksheetVisibility.Hidden : Return XlSheetVisibility.xlSheetHidden
                    Case XLWorksheetVisibility.VeryHidden : Return XlSheetVisibility.xlSheetVeryHidden
                    Case Else : Return XlSheetVisibility.xlSheetVisible
                End Select
            End Get
            Set(value As Object)
                Dim v As Integer = If(TypeOf value Is Boolean, If(CBool(value), -1, 0), CInt(value))
                XL.Visibility = If(v = 0, XLWorksheetVisibility.Hidden, If(v = 2, XLWorksheetVisibility.VeryHidden, XLWorksheetVisibility.Visible))
            End Set
        End Property

        Public ReadOnly Property Tab As Tab
            Get
                If _tab Is Nothing Then _tab = New Tab(Me)
                Return _tab
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, New Area(1, 1, MaxRow, MaxCol))
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Me, New List(Of Area) From {New Area(1, 1, MaxRow, MaxCol)}, RangeKind.Rows)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Me, New List(Of Area) From {New Area(1, 1, MaxRow, MaxCol)}, RangeKind.Columns)
            End Get
        End Property

        ''' <summary>Range("A1"), Range("A1:B2"), Range(cell1, cell2) with addresses or ranges.</summary>
        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Get
                Dim a = ToRange(Cell1)
                If IsMissing(Cell2) Then Return a
                Dim b = ToRange(Cell2)
                Dim x = a.Bounds, y = b.Bounds
                Return New Range(Me, New Area(Math.Min(x.R1, y.R1), Math.Min(x.C1, y.C1), Math.Max(x.R2, y.R2), Math.Max(x.C2, y.C2)))
            End Get
        End Property

        Private Function ToRange(o As Object) As Range
            If TypeOf o Is Range Then Return CType(o, Range)
            Return New Range(Me, ParseAddress(CStr(o)))
        End Function

        ''' <summary>The cells holding values or formulas (A1 when the sheet is empty).</summary>
        Public ReadOnly Property UsedRange As Range
            Get
                Dim u = UsedArea()
                If u Is Nothing Then Return New Range(Me, New Area(1, 1, 1, 1))
                Return New Range(Me, u.Value)
            End Get
        End Property

        Friend Function UsedArea() As Area?
            Dim lr = LastRow()
            If lr = 0 Then Return Nothing
            Dim fr = XL.FirstRowUsed(XLCellsUsedOptions.AllContents), fc = XL.FirstColumnUsed(XLCellsUsedOptions.AllContents)
            Return New Area(fr.RowNumber(), fc.ColumnNumber(), lr, LastCol())
        End Function

        Friend Function LastRow() As Integer
            Dim r = XL.LastRowUsed(XLCellsUsedOptions.AllContents)
            Return If(r Is Nothing, 0, r.RowNumber())
        End Function

        Friend Function LastCol() As Integer
            Dim c = XL.LastColumnUsed(XLCellsUsedOptions.AllContents)
            Return If(c Is Nothing, 0, c.ColumnNumber())
        End Function

        Public Sub Activate()
            Book.Activate()
            Book.ActiveWs = Me
            If XL.Visibility <> XLWorksheetVisibility.Visible Then XL.Visibility = XLWorksheetVisibility.Visible
        End Sub

        ''' <summary>
        ''' Replace is ignored, and the sheet only becomes active; in Excel, Replace set to False
        ''' adds the sheet to the sheets already selected.
        ''' </summary>
        Public Sub [Select](Optional Replace As Object = Nothing)
            Activate()
        End Sub

        ''' <summary>Removes the sheet; the next (or previous) sheet becomes active.</summary>
        Public Sub Delete()
            Dim all = Book.AllSheets()
            If all.Count <= 1 Then Throw ComException("A workbook must contain at least one visible worksheet.")
            Dim wasActive = Book.ActiveWs Is Me
            Dim i = all.IndexOf(Me)
            Book.SheetMap.Remove(XL)
            XL.Delete()
            If wasActive Then
                Dim rest = Book.AllSheets()
                Book.ActiveWs = rest(Math.Min(i, rest.Count - 1))
            End If
        End Sub

        ''' <summary>Copies the sheet ("Name (2)") before/after a sheet, or into a new workbook.</summary>
        Public Sub Copy(Optional Before As Object = Nothing, Optional After As Object = Nothing)
            Dim target As Worksheet = If(TypeOf Before Is Worksheet, CType(Before, Worksheet), If(TypeOf After Is Worksheet, CType(After, Worksheet), Nothing))
            If target Is Nothing Then
                Dim nb = Book.AppRef.Workbooks.Add()
                Dim old = nb.XL.Worksheet(1)
                Dim cp = XL.CopyTo(nb.XL, XL.Name)
                nb.SheetMap.Remove(old)
                old.Delete()
                nb.ActiveWs = nb.Wrap(cp)
                Return
            End If
            Dim tb = target.Book
            Dim n = XL.Name
            Dim k = 1
            Dim candidate As String
            Do
                k += 1
                Dim suffix = " (" & k & ")"
                candidate = If(n.Length + suffix.Length > 31, n.Substring(0, 31 - suffix.Length), n) & suffix
            Loop While tb.XL.Worksheets.Contains(candidate)
            Dim pos = If(TypeOf Before Is Worksheet, target.XL.Position, target.XL.Position + 1)
            Dim copied = XL.CopyTo(tb.XL, candidate, pos)
            Dim w = tb.Wrap(copied)
            w.Activate()
        End Sub

        Public Sub Move(Optional Before As Object = Nothing, Optional After As Object = Nothing)
            If TypeOf Before Is Worksheet Then
                Dim t = CType(Before, Worksheet)
                Dim p = t.XL.Position
                XL.Position = If(XL.Position < p, p - 1, p)
            ElseIf TypeOf After Is Worksheet Then
                Dim t = CType(After, Worksheet)
                Dim p = t.XL.Position
                XL.Position = If(XL.Position <= p, p, p + 1)
            End If
            Activate()
        End Sub

        ''' <summary>Pastes the copied range, or else the clipboard's tab-separated text, at
        ''' Destination or the active cell.</summary>
        Public Sub Paste(Optional Destination As Object = Nothing, Optional Link As Object = Nothing)
            ' Link is ignored here, so the values are always pasted; in Excel, Link set to True
            ' pastes a link to the source instead.
            Dim dest As Range = If(TypeOf Destination Is Range, CType(Destination, Range), ActiveCellRange)
            Dim app = Book.AppRef
            Dim text As String = Nothing
            Try
                If System.Windows.Forms.Clipboard.ContainsText() Then text = System.Windows.Forms.Clipboard.GetText()
            Catch
            End Try
            If app.ClipSource IsNot Nothing AndAlso (text Is Nothing OrElse text = app.ClipText OrElse (app.ClipText = "" AndAlso text = " ")) Then
                dest.PasteFrom(app.ClipSource, XlPasteType.xlPasteAll, False)
                If app.ClipIsCut Then app.CutCopyMode = False
                Return
            End If
            If text Is Nothing Then Return
            dest.PasteText(text)
        End Sub

        Public ReadOnly Property Sort As Sort
            Get
                If _sort Is Nothing Then _sort = New Sort(Me, Nothing)
                Return _sort
            End Get
        End Property

        Public ReadOnly Property AutoFilter As AutoFilter
            Get
                If FilterArea Is Nothing Then Return Nothing
                Return New AutoFilter(Me)
            End Get
        End Property

        Public Property AutoFilterMode As Boolean
            Get
                Return FilterArea IsNot Nothing
            End Get
            Set(value As Boolean)
                If Not value Then RemoveFilter()
            End Set
        End Property

        Public ReadOnly Property FilterMode As Boolean
            Get
                Return FilterArea IsNot Nothing AndAlso FilterCriteria.Count > 0
            End Get
        End Property

        Public Sub ShowAllData()
            FilterCriteria.Clear()
            ApplyFilter()
        End Sub

        Friend Sub RemoveFilter()
            FilterCriteria.Clear()
            ApplyFilter()
            FilterArea = Nothing
        End Sub

        ''' <summary>Hides the filter range's data rows that fail a column criterion.</summary>
        Friend Sub ApplyFilter()
            If FilterArea Is Nothing Then Return
            Dim a = FilterArea.Value
            For r = a.R1 + 1 To a.R2
                Dim ok = True
                For Each kv In FilterCriteria
                    If Not kv.Value(XL.Cell(r, a.C1 + kv.Key - 1)) Then ok = False : Exit For
                Next
                Dim row = XL.Row(r)
                If ok Then
                    If row.IsHidden Then row.Unhide()
                ElseIf Not row.IsHidden Then
                    row.Hide()
                End If
            Next
        End Sub

        Public ReadOnly Property QueryTables As QueryTables
            Get
                Return New QueryTables(Me)
            End Get
        End Property

        Public ReadOnly Property Shapes As Shapes
            Get
                Return New Shapes(Me)
            End Get
        End Property

        Public Function ChartObjects(Optional Index As Object = Nothing) As Object
            Dim co As New ChartObjects(Me)
            If IsMissing(Index) Then Return co
            Return co.Item(Index)
        End Function

        Public Function PivotTables(Optional Index As Object = Nothing) As Object
            ' With no index the pivot tables come back as a plain array, not as the PivotTables
            ' collection that Excel returns.
            If IsMissing(Index) Then Return PivotList.ToArray()
            If TypeOf Index Is String Then
                For Each p In PivotList
                    If String.Equals(p.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return p
                Next
                Throw ComException("Unable to get the PivotTables property of the Worksheet class")
            End If
            Return PivotList(CInt(Index) - 1)
        End Function

        Public ReadOnly Property Hyperlinks As Hyperlinks
            Get
                Return New Hyperlinks(Me)
            End Get
        End Property

        ''' <summary>
        ''' Calculate does nothing here, whereas Excel recalculates the formulas on the sheet.
        ''' </summary>
        Public Sub Calculate()
        End Sub

        ''' <summary>
        ''' Protect stores nothing and locks nothing here, whereas Excel protects the sheet's
        ''' contents and objects under the given password.
        ''' </summary>
        Public Sub Protect(Optional Password As Object = Nothing, Optional DrawingObjects As Object = Nothing, Optional Contents As Object = Nothing, Optional Scenarios As Object = Nothing, Optional UserInterfaceOnly As Object = Nothing)
        End Sub

        ''' <summary>
        ''' Unprotect neither checks the password nor changes anything here; Excel refuses a wrong
        ''' password.
        ''' </summary>
        Public Sub Unprotect(Optional Password As Object = Nothing)
        End Sub
    End Class

    ''' <summary>A sheet tab's colour.</summary>
    Public Class Tab
        Private ReadOnly ws As Worksheet
        Private _colorIndex As Object = XlColorIndex.xlColorIndexNone
        Friend Sub New(ws As Worksheet)
            Me.ws = ws
        End Sub
        Public Property ColorIndex As Object
            Get
                Return _colorIndex
            End Get
            Set(value As Object)
                _colorIndex = value
                Dim i = CInt(value)
                If i > 0 AndAlso i <= 56 Then ws.XL.TabColor = XLColor.FromIndex(i + 7)
            End Set
        End Property
        Public Property Color As Object
            Get
                Return FromXLColor(ws.XL.TabColor)
            End Get
            Set(value As Object)
                If TypeOf value Is Boolean Then Return
                ws.XL.TabColor = ToXLColor(value)
            End Set
        End Property
        ''' <summary>
        ''' ThemeColor and TintAndShade are only stored and never reach the tab's colour; in Excel,
        ''' setting them changes how the tab is coloured.
        ''' </summary>
        Public Property ThemeColor As Object
        Public Property TintAndShade As Object = 0
    End Class

End Namespace
