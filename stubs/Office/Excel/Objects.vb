' Stand-in for Excel's drawing and reporting objects (Microsoft.Office.Interop.Excel): shapes and
' charts, pivot caches and tables, sparklines and hyperlinks. They keep what the add-in sets on
' them; nothing is drawn, and a pivot table computes no cells.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Reflection
Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>
    ''' Keeps charts, pivot tables and sparkline groups in lists on the worksheet, pivot caches in
    ''' their own collection, and hyperlinks in the ClosedXML sheet; the collection classes add to,
    ''' index (one-based), count and enumerate those lists.
    ''' </summary>
    <DefaultMember("Item")>
    Public Class Shapes
        Implements IEnumerable
        Private ReadOnly ws As Worksheet
        Friend Sub New(ws As Worksheet)
            Me.ws = ws
        End Sub

        Public Function AddChart(Optional XlChartType As Object = Nothing, Optional Left As Object = Nothing, Optional Top As Object = Nothing, Optional Width As Object = Nothing, Optional Height As Object = Nothing) As Shape
            Dim co = New ChartObjects(ws).Add(If(IsMissing(Left), 0, Left), If(IsMissing(Top), 0, Top), If(IsMissing(Width), 360, Width), If(IsMissing(Height), 216, Height))
            If Not IsMissing(XlChartType) Then co.Chart.ChartType = XlChartType
            Return New Shape(co)
        End Function

        Public Function AddChart2(Optional Style As Object = Nothing, Optional XlChartType As Object = Nothing, Optional Left As Object = Nothing, Optional Top As Object = Nothing, Optional Width As Object = Nothing, Optional Height As Object = Nothing, Optional NewLayout As Object = Nothing) As Shape
            Return AddChart(XlChartType, Left, Top, Width, Height)
        End Function

        ''' <summary>
        ''' Only charts count as shapes in this stub, so Item, Count and enumeration skip every
        ''' other kind of shape, unlike Excel's Shapes.
        ''' </summary>
        Default Public ReadOnly Property Item(Index As Object) As Shape
            Get
                Return New Shape(CType(New ChartObjects(ws).Item(Index), ChartObject))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return ws.ChartList.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return ws.ChartList.Select(Function(c) New Shape(c)).ToList().GetEnumerator()
        End Function
    End Class

    Public Class Shape
        Private ReadOnly co As ChartObject
        Friend Sub New(co As ChartObject)
            Me.co = co
        End Sub

        Public ReadOnly Property Chart As Chart
            Get
                Return co.Chart
            End Get
        End Property

        Public Property Name As String
            Get
                Return co.Name
            End Get
            Set(value As String)
                co.Name = value
            End Set
        End Property

        Public Property Left As Object
            Get
                Return co.Left
            End Get
            Set(value As Object)
                co.Left = value
            End Set
        End Property

        Public Property Top As Object
            Get
                Return co.Top
            End Get
            Set(value As Object)
                co.Top = value
            End Set
        End Property

        Public Property Width As Object
            Get
                Return co.Width
            End Get
            Set(value As Object)
                co.Width = value
            End Set
        End Property

        Public Property Height As Object
            Get
                Return co.Height
            End Get
            Set(value As Object)
                co.Height = value
            End Set
        End Property

        Public Sub [Select](Optional Replace As Object = Nothing)
            co.Select()
        End Sub

        Public Sub Delete()
            co.Delete()
        End Sub
    End Class

    <DefaultMember("Item")>
    Public Class ChartObjects
        Implements IEnumerable
        Private ReadOnly ws As Worksheet
        Friend Sub New(ws As Worksheet)
            Me.ws = ws
        End Sub

        Public Function Add(Left As Object, Top As Object, Width As Object, Height As Object) As ChartObject
            Dim co As New ChartObject(ws) With {.Left = Left, .Top = Top, .Width = Width, .Height = Height, .Name = "Chart " & (ws.ChartList.Count + 1)}
            ws.ChartList.Add(co)
            Return co
        End Function

        Default Public ReadOnly Property Item(Index As Object) As Object
            Get
                If TypeOf Index Is String Then Return ws.ChartList.First(Function(c) String.Equals(c.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                Return ws.ChartList(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return ws.ChartList.Count
            End Get
        End Property

        Public Sub Delete()
            ws.ChartList.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return ws.ChartList.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class ChartObject
        Private ReadOnly ws As Worksheet
        Friend Sub New(ws As Worksheet)
            Me.ws = ws
            Chart = New Chart(ws)
        End Sub
        Public ReadOnly Property Chart As Chart
        Public Property Name As String = ""
        Public Property Left As Object = 0
        Public Property Top As Object = 0
        Public Property Width As Object = 360
        Public Property Height As Object = 216
        Public Property Visible As Boolean = True

        Public Sub [Select](Optional Replace As Object = Nothing)
            ws.SelectedObject = Me
            ws.ActiveChartObj = Chart
        End Sub

        Public Sub Activate()
            [Select]()
        End Sub

        Public Sub Delete()
            ws.ChartList.Remove(Me)
            If ws.ActiveChartObj Is Chart Then ws.ActiveChartObj = Nothing : ws.SelectedObject = Nothing
        End Sub
    End Class

    Public Class _Chart
        Friend ReadOnly Ws As Worksheet
        Friend Sub New(ws As Worksheet)
            Me.Ws = ws
        End Sub
        Public Property ChartType As Object = XlChartType.xlColumnClustered
        Public Property HasTitle As Boolean
        Public Property HasLegend As Boolean = True
        Public Property ChartStyle As Object = 201
        Public Property Layout As Object
        Public Property SourceData As Range
        Public Property PlotBy As Object
        Public ReadOnly Property ChartTitle As New ChartTitle()
        Public ReadOnly Property Elements As New List(Of Object)

        Public Sub SetSourceData(Source As Range, Optional PlotBy As Object = Nothing)
            SourceData = Source
            Me.PlotBy = PlotBy
        End Sub

        Public Sub ApplyLayout(Layout As Integer, Optional ChartType As Object = Nothing)
            Me.Layout = Layout
            If Not IsMissing(ChartType) Then Me.ChartType = ChartType
        End Sub

        ''' <summary>
        ''' Only records the element; msoElementChartTitleNone leaves HasTitle as it is, unlike
        ''' Excel, which removes the title.
        ''' </summary>
        Public Sub SetElement(Element As Microsoft.Office.Core.MsoChartElementType)
            Elements.Add(Element)
            If Element = Microsoft.Office.Core.MsoChartElementType.msoElementChartTitleAboveChart Then HasTitle = True
        End Sub

        Public ReadOnly Property Parent As Object
            Get
                Return Ws.ChartList.FirstOrDefault(Function(c) c.Chart Is Me)
            End Get
        End Property
    End Class

    Public Class Chart
        Inherits _Chart
        Friend Sub New(ws As Worksheet)
            MyBase.New(ws)
        End Sub
    End Class

    Public Class ChartTitle
        Public Property Text As String = ""
        Public Property Caption As String
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property
    End Class

    <DefaultMember("Item")>
    Public Class PivotCaches
        Implements IEnumerable
        Private ReadOnly wb As _Workbook
        Friend ReadOnly Items As New List(Of PivotCache)
        Friend Sub New(wb As _Workbook)
            Me.wb = wb
        End Sub

        Public Function Create(SourceType As Object, Optional SourceData As Object = Nothing, Optional Version As Object = Nothing) As PivotCache
            Dim pc As New PivotCache With {.SourceType = SourceType, .SourceData = SourceData, .Version = Version, .wb = wb}
            Items.Add(pc)
            Return pc
        End Function

        Public Function Add(SourceType As Object, Optional SourceData As Object = Nothing) As PivotCache
            Return Create(SourceType, SourceData)
        End Function

        Default Public ReadOnly Property Item(Index As Object) As PivotCache
            Get
                Return Items(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class PivotCache
        Public Property SourceType As Object
        Public Property SourceData As Object
        Public Property Version As Object
        Public Property RefreshOnFileOpen As Boolean
        Public Property MissingItemsLimit As Object = XlPivotTableMissingItems.xlMissingItemsDefault
        Friend wb As _Workbook

        Public Function CreatePivotTable(TableDestination As Object, Optional TableName As Object = Nothing, Optional ReadData As Object = Nothing, Optional DefaultVersion As Object = Nothing) As PivotTable
            Dim dest = If(TypeOf TableDestination Is String, Destination(CStr(TableDestination)), CType(TableDestination, Range))
            Dim pt As New PivotTable(Me, dest) With {.Name = If(IsMissing(TableName), "PivotTable" & (dest.Ws.PivotList.Count + 1), CStr(TableName))}
            dest.Ws.PivotList.Add(pt)
            Return pt
        End Function

        ' A destination given as text, as Excel takes it: "Sheet!R3C1", "'My Sheet'!A3", or a cell of the active sheet.
        Private Function Destination(ref As String) As Range
            Dim bang = ref.LastIndexOf("!"c)
            Dim ws As Worksheet = If(bang < 0, wb.ActiveSheet, wb.Worksheets(ref.Substring(0, bang).Trim("'"c)))
            Dim cell = ref.Substring(bang + 1).Trim()
            Dim m = System.Text.RegularExpressions.Regex.Match(cell, "^R(\d+)C(\d+)$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            Return If(m.Success, ws.Cells(CInt(m.Groups(1).Value), CInt(m.Groups(2).Value)), ws.Range(cell))
        End Function

        ''' <summary>
        ''' Does nothing in this stub, unlike Excel, which rereads the source data.
        ''' </summary>
        Public Sub Refresh()
        End Sub
    End Class

    Public Class PivotTable
        Private ReadOnly cache As PivotCache
        Private ReadOnly fields As New Dictionary(Of String, PivotField)(StringComparer.OrdinalIgnoreCase)
        Friend Sub New(cache As PivotCache, dest As Range)
            Me.cache = cache
            TableRange1 = dest
        End Sub

        Public Property Name As String = ""
        Public ReadOnly Property TableRange1 As Range
        Public Function PivotCache() As PivotCache
            Return cache
        End Function

        ''' <summary>
        ''' Any unknown name makes a new field here instead of failing as Excel does, and a missing
        ''' index gives an array, not a PivotFields collection.
        ''' </summary>
        Public Function PivotFields(Optional Index As Object = Nothing) As Object
            If IsMissing(Index) Then Return fields.Values.ToArray()
            Dim n = CStr(Index)
            Dim f As PivotField = Nothing
            If Not fields.TryGetValue(n, f) Then
                f = New PivotField With {.Name = n, .Caption = n}
                fields(n) = f
            End If
            Return f
        End Function

        Public Function AddDataField(Field As Object, Optional Caption As Object = Nothing, Optional [Function] As Object = Nothing) As PivotField
            Dim src = CType(Field, PivotField)
            ' The default caption is always "Sum of" and the field name, even when Function names
            ' another calculation, unlike Excel, whose caption follows the function.
            Dim f As New PivotField With {.Name = If(IsMissing(Caption), "Sum of " & src.Name, CStr(Caption)), .Caption = .Name, .Orientation = XlPivotFieldOrientation.xlDataField, .Function = If(IsMissing([Function]), XlConsolidationFunction.xlSum, [Function])}
            fields(f.Name) = f
            Return f
        End Function

        Public Sub RowAxisLayout(RowLayout As Object)
            Me.RowLayout = RowLayout
        End Sub

        Public Sub RepeatAllLabels(Repeat As Object)
            RepeatLabels = Repeat
        End Sub

        Public Function RefreshTable() As Boolean
            Return True
        End Function

        Public Property RowLayout As Object
        Public Property RepeatLabels As Object
        Public Property ColumnGrand As Boolean = True
        Public Property RowGrand As Boolean = True
        Public Property HasAutoFormat As Boolean = True
        Public Property DisplayErrorString As Boolean
        Public Property DisplayNullString As Boolean = True
        Public Property EnableDrilldown As Boolean = True
        Public Property ErrorString As String = ""
        Public Property MergeLabels As Boolean
        Public Property NullString As String = ""
        Public Property PageFieldOrder As Object = 2
        Public Property PageFieldWrapCount As Object = 0
        Public Property PreserveFormatting As Boolean = True
        Public Property SaveData As Boolean = True
        Public Property PrintTitles As Boolean
        Public Property RepeatItemsOnEachPrintedPage As Boolean = True
        Public Property TotalsAnnotation As Boolean
        Public Property CompactRowIndent As Object = 1
        Public Property InGridDropZones As Boolean
        Public Property DisplayFieldCaptions As Boolean = True
        Public Property DisplayMemberPropertyTooltips As Boolean
        Public Property DisplayContextTooltips As Boolean = True
        Public Property ShowDrillIndicators As Boolean = True
        Public Property PrintDrillIndicators As Boolean
        Public Property AllowMultipleFilters As Boolean
        Public Property SortUsingCustomLists As Boolean = True
        Public Property FieldListSortAscending As Boolean
        Public Property ShowValuesRow As Boolean
        Public Property CalculatedMembersInFilters As Boolean
        Public Property CompactLayoutRowHeader As String = "Row Labels"
        Public Property CompactLayoutColumnHeader As String = "Column Labels"
        Public Property ShowTableStyleRowStripes As Boolean
        Public Property TableStyle2 As Object
    End Class

    Public Class PivotField
        Public Property Name As String = ""
        Public Property Caption As String = ""
        Public Property Orientation As Object = XlPivotFieldOrientation.xlHidden
        Public Property Position As Object = 1
        Public Property [Function] As Object
        Public Property NumberFormat As Object = "General"
        Public Property Subtotals As Object
    End Class

    <DefaultMember("Item")>
    Public Class SparklineGroups
        Implements IEnumerable
        Private ReadOnly rng As Range
        Friend Sub New(rng As Range)
            Me.rng = rng
        End Sub

        Private Function Mine() As List(Of SparklineGroup)
            Dim b = rng.Bounds
            Return rng.Ws.SparkList.Where(Function(g) g.Area.R1 <= b.R2 AndAlso g.Area.R2 >= b.R1 AndAlso g.Area.C1 <= b.C2 AndAlso g.Area.C2 >= b.C1).ToList()
        End Function

        Public Function Add(Type As Object, SourceData As Object) As SparklineGroup
            Dim g As New SparklineGroup(rng.Bounds) With {.Type = Type, .SourceData = SourceData}
            rng.Ws.SparkList.Add(g)
            Return g
        End Function

        Default Public ReadOnly Property Item(Index As Object) As SparklineGroup
            Get
                Return Mine()(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Mine().Count
            End Get
        End Property

        Public Sub ClearGroups()
            For Each g In Mine()
                rng.Ws.SparkList.Remove(g)
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Mine().GetEnumerator()
        End Function
    End Class

    Public Class SparklineGroup
        Friend ReadOnly Area As Area
        Friend Sub New(a As Area)
            Area = a
        End Sub
        Public Property Type As Object
        Public Property SourceData As Object
        Public Property LineWeight As Object = 0.75
        Public ReadOnly Property Points As New SparkPoints()
        Public ReadOnly Property SeriesColor As New FormatColor()
    End Class

    Public Class SparkPoints
        Public ReadOnly Property Negative As New SparkColor()
        Public ReadOnly Property Markers As New SparkColor()
        Public ReadOnly Property Highpoint As New SparkColor()
        Public ReadOnly Property Lowpoint As New SparkColor()
        Public ReadOnly Property Firstpoint As New SparkColor()
        Public ReadOnly Property Lastpoint As New SparkColor()
    End Class

    Public Class SparkColor
        Public Property Visible As Boolean
        Public ReadOnly Property Color As New FormatColor()
    End Class

    Public Class FormatColor
        Public Property Color As Object = 0
        Public Property ThemeColor As Object
        Public Property TintAndShade As Object = 0
    End Class

    <DefaultMember("Item")>
    Public Class Hyperlinks
        Implements IEnumerable
        Private ReadOnly ws As Worksheet
        Friend Sub New(ws As Worksheet)
            Me.ws = ws
        End Sub

        ''' <summary>Puts a link (and its display text) into the anchor cell.</summary>
        Public Function Add(Anchor As Object, Address As String, Optional SubAddress As Object = Nothing, Optional ScreenTip As Object = Nothing, Optional TextToDisplay As Object = Nothing) As Hyperlink
            ' ScreenTip is ignored here and the returned Hyperlink's ScreenTip stays empty, unlike
            ' Excel, which sets the tip.
            Dim r = CType(Anchor, Range)
            Dim c = r.Cell(r.FA.R1, r.FA.C1)
            Dim sa = If(IsMissing(SubAddress), "", CStr(SubAddress))
            ' A link that ClosedXML rejects is skipped without an error, unlike Excel, which
            ' raises one.
            Try
                If Address <> "" Then
                    c.SetHyperlink(New XLHyperlink(Address & If(sa <> "", "#" & sa, "")))
                Else
                    c.SetHyperlink(New XLHyperlink(sa))
                End If
            Catch
            End Try
            If Not IsMissing(TextToDisplay) Then c.Value = CStr(TextToDisplay) Else If IsBlank(c) Then c.Value = If(Address <> "", Address, sa)
            Return New Hyperlink With {.Address = Address, .SubAddress = sa, .TextToDisplay = CStr(If(IsMissing(TextToDisplay), "", TextToDisplay)), .Range = r}
        End Function

        Private Shared Function IsBlank(c As IXLCell) As Boolean
            Return Range.IsBlank(c)
        End Function

        Default Public ReadOnly Property Item(Index As Object) As Hyperlink
            Get
                Dim c = ws.XL.Hyperlinks.ElementAt(CInt(Index) - 1)
                ' Only the addresses are filled in; TextToDisplay, ScreenTip and Range stay at
                ' their defaults, unlike Excel's Hyperlink.
                Return New Hyperlink With {.Address = If(c.IsExternal, c.ExternalAddress?.ToString(), ""), .SubAddress = c.InternalAddress}
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return ws.XL.Hyperlinks.Count()
            End Get
        End Property

        Public Sub Delete()
            For Each h In ws.XL.Hyperlinks.ToList()
                ws.XL.Hyperlinks.Delete(h)
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Enumerable.Range(1, Count).Select(Function(i) Item(i)).ToList().GetEnumerator()
        End Function
    End Class

    Public Class Hyperlink
        Public Property Address As String = ""
        Public Property SubAddress As String = ""
        Public Property TextToDisplay As String = ""
        Public Property ScreenTip As String = ""
        Public Property Range As Range
        ''' <summary>
        ''' Follow does nothing in this stub, unlike Excel, which opens the link.
        ''' </summary>
        Public Sub Follow(Optional NewWindow As Object = Nothing, Optional AddHistory As Object = Nothing, Optional ExtraInfo As Object = Nothing, Optional Method As Object = Nothing, Optional HeaderInfo As Object = Nothing)
        End Sub
    End Class

End Namespace
