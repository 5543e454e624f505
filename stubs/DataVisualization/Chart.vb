' Stand-in for System.Windows.Forms.DataVisualization.Charting (the WinForms chart control), whose
' Mono build is an empty skeleton that throws from BeginInit and ChartAreas.Add. Only the members the
' add-in calls: a Control holding its chart areas, series, legends and titles in named collections,
' series bound to the chart's DataSource (XValueMember/YValueMembers) when their points are needed,
' DataManipulator.Sort ordering a series' points, and SaveImage writing an image of the control.
' It draws nothing beyond what a Control draws.
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.IO

Namespace System.Windows.Forms.DataVisualization.Charting

    ''' <summary>
    ''' Only part of the library's chart types are defined here, and the members are numbered in
    ''' order. The library's enum has more members between these, such as FastPoint after Point, so
    ''' an integer cast to this enum names a different type than it would in the library.
    ''' </summary>
    Public Enum SeriesChartType
        Point
        FastLine
        Bubble
        Line
        Spline
        StepLine
        Bar
        Column
        Area
        SplineArea
        Pie
        Doughnut
        Range
        SplineRange
        Radar
        Polar
        Funnel
        Pyramid
    End Enum

    ' The numbers the add-in sets (FrmNavigate.ChartTypeCases.vb): None 0, Square 1, Circle 2, Diamond 3, Triangle 4, Cross 5.
    Public Enum MarkerStyle
        None = 0
        Square = 1
        Circle = 2
        Diamond = 3
        Triangle = 4
        Cross = 5
    End Enum

    Public Enum ChartImageFormat
        Jpeg
        Png
        Bmp
        Tiff
        Gif
        Emf
    End Enum

    Public Enum LightStyle
        None
        Simplistic
    End Enum

    Public Enum PointSortOrder
        Ascending
        Descending
    End Enum

    <Flags>
    Public Enum ScrollBarButtonStyles
        None = 0
        SmallScroll = 1
        ResetZoom = 2
    End Enum

    Public MustInherit Class ChartNamedElement
        Public Property Name As String = ""
    End Class

    ''' <summary>Elements kept in order and found by name; a name is given where none is set, and a
    ''' second element of the same name is refused.</summary>
    Public Class ChartNamedElementCollection(Of T As ChartNamedElement)
        Inherits Collection(Of T)

        Private ReadOnly NameBase As String

        Friend Sub New(nameBase As String)
            Me.NameBase = nameBase
        End Sub

        Default Public Overloads ReadOnly Property Item(name As String) As T
            Get
                Dim found = FindByName(name)
                If found Is Nothing Then Throw New ArgumentException("A chart element with the name '" & name & "' could not be found in the '" & GetType(T).Name & "Collection'.")
                Return found
            End Get
        End Property

        Public Function FindByName(name As String) As T
            For Each e In Me
                If e.Name = name Then Return e
            Next
            Return Nothing
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            If String.IsNullOrEmpty(item.Name) Then
                Dim n = Count + 1
                While FindByName(NameBase & n.ToString(CultureInfo.InvariantCulture)) IsNot Nothing
                    n += 1
                End While
                item.Name = NameBase & n.ToString(CultureInfo.InvariantCulture)
            ElseIf FindByName(item.Name) IsNot Nothing Then
                Throw New ArgumentException("A chart element with the name '" & item.Name & "' already exists in the '" & GetType(T).Name & "Collection'.")
            End If
            MyBase.InsertItem(index, item)
        End Sub
    End Class

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        Public ReadOnly Property ChartAreas As New ChartNamedElementCollection(Of ChartArea)("ChartArea")
        Public ReadOnly Property Series As New ChartNamedElementCollection(Of Series)("Series")
        Public ReadOnly Property Legends As New ChartNamedElementCollection(Of Legend)("Legend")
        Public ReadOnly Property Titles As New ChartNamedElementCollection(Of Title)("Title")
        Public ReadOnly Property DataManipulator As DataManipulator
        Public Property DataSource As Object

        Public Sub New()
            DataManipulator = New DataManipulator(Me)
        End Sub

        ''' <summary>
        ''' BeginInit and EndInit do nothing here. The library's Chart uses this pair to hold back
        ''' its initialization work until EndInit.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>Fills the points of each series that names its members from the DataSource's rows.</summary>
        Friend Sub BindSeries()
            If DataSource Is Nothing Then Return
            For Each s In Series
                If String.IsNullOrEmpty(s.YValueMembers) Then Continue For
                s.Points.Clear()
                Dim yMembers = s.YValueMembers.Split(","c)
                For Each row In DirectCast(DataSource, IEnumerable)
                    Dim props = TypeDescriptor.GetProperties(row)
                    Dim p As New DataPoint()
                    p.YValues = yMembers.Select(Function(m) ToDouble(props(m.Trim()).GetValue(row))).ToArray()
                    If Not String.IsNullOrEmpty(s.XValueMember) Then
                        Dim x = props(s.XValueMember).GetValue(row)
                        p.AxisLabel = Convert.ToString(x, CultureInfo.CurrentCulture)
                        If Not s.IsXValueIndexed AndAlso TypeOf x IsNot String Then p.XValue = ToDouble(x)
                    End If
                    If s.IsXValueIndexed OrElse String.IsNullOrEmpty(s.XValueMember) Then p.XValue = s.Points.Count + 1
                    s.Points.Add(p)
                Next
            Next
        End Sub

        Private Shared Function ToDouble(v As Object) As Double
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return 0
            If TypeOf v Is Date Then Return DirectCast(v, Date).ToOADate()
            Dim d As Double
            If Double.TryParse(Convert.ToString(v, CultureInfo.CurrentCulture), NumberStyles.Any, CultureInfo.CurrentCulture, d) Then Return d
            Return 0
        End Function

        Public Sub SaveImage(imageFileName As String, format As ChartImageFormat)
            Using fs As New FileStream(imageFileName, FileMode.Create, FileAccess.Write)
                SaveImage(fs, ToImageFormat(format))
            End Using
        End Sub

        ''' <summary>
        ''' The image is only what the base Control's DrawToBitmap produces, with no series, axes,
        ''' legends or titles. The library's SaveImage renders the whole chart.
        ''' </summary>
        Public Sub SaveImage(imageStream As Stream, format As ImageFormat)
            Using bmp As New Bitmap(Math.Max(Width, 1), Math.Max(Height, 1))
                DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
                bmp.Save(imageStream, format)
            End Using
        End Sub

        Private Shared Function ToImageFormat(format As ChartImageFormat) As ImageFormat
            Select Case format
                Case ChartImageFormat.Jpeg : Return ImageFormat.Jpeg
                Case ChartImageFormat.Png : Return ImageFormat.Png
                Case ChartImageFormat.Tiff : Return ImageFormat.Tiff
                Case ChartImageFormat.Gif : Return ImageFormat.Gif
                Case ChartImageFormat.Emf : Return ImageFormat.Emf
                Case Else : Return ImageFormat.Bmp
            End Select
        End Function
    End Class

    Public Class DataManipulator
        Private ReadOnly Owner As Chart

        Friend Sub New(owner As Chart)
            Me.Owner = owner
        End Sub

        ''' <summary>Orders the points of each named series (comma-separated) by "X", "Y", "Y2" ... or "AxisLabel".</summary>
        Public Sub Sort(pointSortOrder As PointSortOrder, sortBy As String, seriesName As String)
            ' Points are rebuilt from DataSource each time Sort runs, which drops any points added
            ' by hand to a series that has YValueMembers. The library's Chart binds once, on
            ' DataBind or when it first paints, and its Sort then orders the points already there.
            Owner.BindSeries()
            Dim key As Func(Of DataPoint, IComparable)
            Select Case sortBy.Trim().ToUpperInvariant()
                Case "X" : key = Function(p) p.XValue
                Case "AXISLABEL" : key = Function(p) p.AxisLabel
                Case Else
                    Dim i = If(sortBy.Trim().Length > 1, CInt(sortBy.Trim().Substring(1)) - 1, 0)
                    key = Function(p) p.YValues(i)
            End Select
            For Each name In seriesName.Split(","c)
                Dim s = Owner.Series(name.Trim())
                Dim sorted = If(pointSortOrder = PointSortOrder.Ascending, s.Points.OrderBy(key), s.Points.OrderByDescending(key)).ToList()
                s.Points.Clear()
                For Each p In sorted
                    s.Points.Add(p)
                Next
            Next
        End Sub
    End Class

    Public Class ChartArea
        Inherits ChartNamedElement
        Public ReadOnly Property Area3DStyle As New ChartArea3DStyle()
        Public ReadOnly Property AxisX As New Axis()
        Public ReadOnly Property AxisY As New Axis()
        Public ReadOnly Property CursorX As New AxisCursor()
        Public ReadOnly Property CursorY As New AxisCursor()
    End Class

    Public Class ChartArea3DStyle
        Public Property Enable3D As Boolean
        Public Property Inclination As Integer = 30
        Public Property IsClustered As Boolean
        Public Property IsRightAngleAxes As Boolean = True
        Public Property Perspective As Integer
        Public Property Rotation As Integer = 30
        Public Property WallWidth As Integer = 7
        Public Property LightStyle As LightStyle = LightStyle.Simplistic
    End Class

    Public Class Axis
        Public Property IsMarginVisible As Boolean = True
        Public ReadOnly Property ScrollBar As New AxisScrollBar()
        Public ReadOnly Property ScaleView As New AxisScaleView()
    End Class

    Public Class AxisScrollBar
        Public Property IsPositionedInside As Boolean = True
        Public Property ButtonStyle As ScrollBarButtonStyles = ScrollBarButtonStyles.SmallScroll Or ScrollBarButtonStyles.ResetZoom
        Public Property Size As Double = 14
        Public Property BackColor As Color = Color.White
    End Class

    Public Class AxisScaleView
        Public Property Zoomable As Boolean = True
    End Class

    Public Class AxisCursor
        Public Property IsUserSelectionEnabled As Boolean
        Public Property Position As Double = Double.NaN
        Public Property AutoScroll As Boolean = True
    End Class

    Public Class Series
        Inherits ChartNamedElement

        Private ReadOnly Custom As New Dictionary(Of String, String)(StringComparer.Ordinal)

        Public Property ChartArea As String = ""
        Public Property Legend As String = ""
        Public Property Color As Color = Color.Empty
        Public Property BorderColor As Color = Color.Empty
        Public Property ChartType As SeriesChartType = SeriesChartType.Column
        Public Property XValueMember As String = ""
        Public Property YValueMembers As String = ""
        Public Property IsVisibleInLegend As Boolean = True
        Public Property IsXValueIndexed As Boolean
        Public Property IsValueShownAsLabel As Boolean
        Public Property MarkerStyle As MarkerStyle = MarkerStyle.None
        Public Property MarkerSize As Integer = 5
        Public ReadOnly Property Points As New List(Of DataPoint)

        ''' <summary>A custom property by name (e.g. "PieLabelStyle"); Nothing when not set.</summary>
        Default Public Property Item(name As String) As String
            Get
                Dim v As String = Nothing
                Custom.TryGetValue(name, v)
                Return v
            End Get
            Set(value As String)
                Custom(name) = value
            End Set
        End Property

        ''' <summary>All custom properties as "Name=Value, Name=Value".</summary>
        Public Property CustomProperties As String
            Get
                Return String.Join(", ", Custom.Select(Function(kv) kv.Key & "=" & kv.Value))
            End Get
            Set(value As String)
                Custom.Clear()
                For Each part In If(value, "").Split(","c)
                    Dim eq = part.IndexOf("="c)
                    If eq > 0 Then Custom(part.Substring(0, eq).Trim()) = part.Substring(eq + 1).Trim()
                Next
            End Set
        End Property
    End Class

    Public Class DataPoint
        Public Property XValue As Double
        Public Property YValues As Double() = {0.0}
        Public Property AxisLabel As String = ""
    End Class

    Public Class Legend
        Inherits ChartNamedElement

        Public Sub New()
        End Sub

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public Property BackColor As Color = Color.Empty
        Public Property Enabled As Boolean = True
        Public Property Font As Font
        Public Property IsTextAutoFit As Boolean = True
        Public Property DockedToChartArea As String = "NotSet"
    End Class

    Public Class Title
        Inherits ChartNamedElement
        Public Property Text As String = ""
        Public Property Font As Font
        Public Property ForeColor As Color = Color.Black
        Public Property ShadowColor As Color = Color.FromArgb(128, 0, 0, 0)
        Public Property ShadowOffset As Integer
    End Class

End Namespace
