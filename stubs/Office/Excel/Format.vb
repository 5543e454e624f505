' Stand-in for Excel's Font, Interior, Borders and Border objects (Microsoft.Office.Interop.Excel):
' settings that ClosedXML can hold go to the cells' styles; the rest are kept on the object.
Imports System.Reflection
Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>
    ''' Maps Excel font, fill and border settings onto the ClosedXML styles of the range's cells
    ''' through Range.ForStyle, and reads them back from the first cell's style.
    ''' </summary>
    Public Class Font
        Private ReadOnly rng As Range
        Friend Sub New(rng As Range)
            Me.rng = rng
        End Sub

        Private ReadOnly Property F As IXLFont
            Get
                Return rng.FirstStyle.Font
            End Get
        End Property

        Public Property Bold As Object
            Get
                Return F.Bold
            End Get
            Set(v As Object)
                Dim b = CBool(v)
                rng.ForStyle(Sub(st) st.Font.Bold = b)
            End Set
        End Property

        Public Property Italic As Object
            Get
                Return F.Italic
            End Get
            Set(v As Object)
                Dim b = CBool(v)
                rng.ForStyle(Sub(st) st.Font.Italic = b)
            End Set
        End Property

        Public Property Strikethrough As Object
            Get
                Return F.Strikethrough
            End Get
            Set(v As Object)
                Dim b = CBool(v)
                rng.ForStyle(Sub(st) st.Font.Strikethrough = b)
            End Set
        End Property

        Public Property Size As Object
            Get
                Return F.FontSize
            End Get
            Set(v As Object)
                Dim d = CDbl(v)
                rng.ForStyle(Sub(st) st.Font.FontSize = d)
            End Set
        End Property

        Public Property Name As Object
            Get
                Return F.FontName
            End Get
            Set(v As Object)
                Dim n = CStr(v)
                rng.ForStyle(Sub(st) st.Font.FontName = n)
            End Set
        End Property

        Public Property Color As Object
            Get
                Return FromXLColor(F.FontColor)
            End Get
            Set(v As Object)
                Dim c = ToXLColor(v)
                rng.ForStyle(Sub(st) st.Font.FontColor = c)
            End Set
        End Property

        Public Property ColorIndex As Object
            Get
                ' Always gives xlColorIndexAutomatic in this stub, unlike Excel, which returns the
                ' font's palette index; a set value outside 1 to 56 is ignored.
                Return XlColorIndex.xlColorIndexAutomatic
            End Get
            Set(v As Object)
                Dim i = CInt(v)
                If i > 0 AndAlso i <= 56 Then rng.ForStyle(Sub(st) st.Font.FontColor = XLColor.FromIndex(i + 7))
            End Set
        End Property

        Public Property Underline As Object
            Get
                ' A double underline reads back as single here, unlike Excel, which reports
                ' xlUnderlineStyleDouble.
                Return If(F.Underline = XLFontUnderlineValues.None, XlUnderlineStyle.xlUnderlineStyleNone, XlUnderlineStyle.xlUnderlineStyleSingle)
            End Get
            Set(v As Object)
                Dim n = If(TypeOf v Is Boolean, If(CBool(v), 2, -4142), CInt(v))
                Dim u = If(n = XlUnderlineStyle.xlUnderlineStyleSingle, XLFontUnderlineValues.Single, If(n = XlUnderlineStyle.xlUnderlineStyleDouble, XLFontUnderlineValues.Double, XLFontUnderlineValues.None))
                rng.ForStyle(Sub(st) st.Font.Underline = u)
            End Set
        End Property

        Public Property ThemeColor As Object
        Public Property TintAndShade As Object = 0
        Public Property ThemeFont As Object = XlThemeFont.xlThemeFontNone
        Public Property Superscript As Object = False
        Public Property Subscript As Object = False
        Public Property OutlineFont As Object = False
        Public Property Shadow As Object = False
        Public Property FontStyle As Object = "Regular"
    End Class

    Public Class Interior
        Private ReadOnly rng As Range
        Friend Sub New(rng As Range)
            Me.rng = rng
        End Sub

        Public Property Color As Object
            Get
                Return FromXLColor(rng.FirstStyle.Fill.BackgroundColor)
            End Get
            Set(v As Object)
                Dim c = ToXLColor(v)
                rng.ForStyle(Sub(st) st.Fill.BackgroundColor = c)
            End Set
        End Property

        Public Property ColorIndex As Object
            Get
                ' Only none or automatic comes back in this stub, unlike Excel, which gives the
                ' fill's palette index.
                Return If(rng.FirstStyle.Fill.PatternType = XLFillPatternValues.None, XlColorIndex.xlColorIndexNone, XlColorIndex.xlColorIndexAutomatic)
            End Get
            Set(v As Object)
                Dim i = CInt(v)
                If i = XlColorIndex.xlColorIndexNone OrElse i = 0 Then
                    rng.ForStyle(Sub(st) st.Fill.PatternType = XLFillPatternValues.None)
                ElseIf i > 0 AndAlso i <= 56 Then
                    rng.ForStyle(Sub(st) st.Fill.BackgroundColor = XLColor.FromIndex(i + 7))
                End If
            End Set
        End Property

        Public Property Pattern As Object
            Get
                Return If(rng.FirstStyle.Fill.PatternType = XLFillPatternValues.None, XlPattern.xlPatternNone, XlPattern.xlPatternSolid)
            End Get
            Set(v As Object)
                ' Any pattern but xlPatternNone is ignored here, and the getter reports solid for
                ' every filled cell, unlike Excel, which keeps each pattern.
                If CInt(v) = XlPattern.xlPatternNone Then rng.ForStyle(Sub(st) st.Fill.PatternType = XLFillPatternValues.None)
            End Set
        End Property

        Public Property ThemeColor As Object
        Public Property TintAndShade As Object = 0
        Public Property PatternColorIndex As Object = XlColorIndex.xlColorIndexAutomatic
        Public Property PatternTintAndShade As Object = 0
        Public Property PatternColor As Object = 0
    End Class

    <DefaultMember("Item")>
    Public Class Borders
        Implements IEnumerable
        Private ReadOnly rng As Range
        Friend Sub New(rng As Range)
            Me.rng = rng
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As Border
            Get
                Return New Border(rng, CInt(Index))
            End Get
        End Property

        Private Function All() As Border()
            Return {New Border(rng, XlBordersIndex.xlEdgeLeft), New Border(rng, XlBordersIndex.xlEdgeTop), New Border(rng, XlBordersIndex.xlEdgeBottom), New Border(rng, XlBordersIndex.xlEdgeRight), New Border(rng, XlBordersIndex.xlInsideVertical), New Border(rng, XlBordersIndex.xlInsideHorizontal)}
        End Function

        Public Property LineStyle As Object
            Get
                ' Reads a newly made Border, so this gives xlLineStyleNone whatever the cells
                ' hold, unlike Excel, which reports the range's current line style.
                Return Item(XlBordersIndex.xlEdgeBottom).LineStyle
            End Get
            Set(v As Object)
                For Each b In All()
                    b.LineStyle = v
                Next
            End Set
        End Property

        Public Property Weight As Object
            Get
                Return Item(XlBordersIndex.xlEdgeBottom).Weight
            End Get
            Set(v As Object)
                For Each b In All()
                    b.Weight = v
                Next
            End Set
        End Property

        Public Property Color As Object
        Public Property ColorIndex As Object
        Public Property TintAndShade As Object = 0

        Public ReadOnly Property Count As Integer
            Get
                Return 6
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return All().GetEnumerator()
        End Function
    End Class

    ''' <summary>One edge of a range's cells; line style and weight go to the cell borders.</summary>
    Public Class Border
        Private ReadOnly rng As Range
        Private ReadOnly index As Integer
        Private _weight As Object = XlBorderWeight.xlThin
        Private _lineStyle As Object = XlLineStyle.xlLineStyleNone

        Friend Sub New(rng As Range, index As Integer)
            Me.rng = rng
            Me.index = index
        End Sub

        Private Function Style() As XLBorderStyleValues
            Dim ls = CInt(_lineStyle)
            If ls = XlLineStyle.xlLineStyleNone OrElse ls = 0 Then Return XLBorderStyleValues.None
            Select Case ls
                Case XlLineStyle.xlDash : Return XLBorderStyleValues.Dashed
                Case XlLineStyle.xlDot : Return XLBorderStyleValues.Dotted
                Case XlLineStyle.xlDouble : Return XLBorderStyleValues.Double
                Case XlLineStyle.xlDashDot : Return XLBorderStyleValues.DashDot
                Case XlLineStyle.xlDashDotDot : Return XLBorderStyleValues.DashDotDot
            End Select
            Select Case CInt(_weight)
                Case XlBorderWeight.xlMedium : Return XLBorderStyleValues.Medium
                Case XlBorderWeight.xlThick : Return XLBorderStyleValues.Thick
                Case XlBorderWeight.xlHairline : Return XLBorderStyleValues.Hair
                Case Else : Return XLBorderStyleValues.Thin
            End Select
        End Function

        Private Sub Apply()
            Dim s = Style()
            For Each a In rng.Areas_
                Dim x = If(a.IsFullCols OrElse a.IsFullRows, rng.WriteArea(a), New Area?(a))
                If x Is Nothing Then Continue For
                Dim r = rng.Ws.XL.Range(x.Value.R1, x.Value.C1, x.Value.R2, x.Value.C2)
                Select Case index
                    Case XlBordersIndex.xlEdgeLeft : r.Style.Border.LeftBorder = s
                    Case XlBordersIndex.xlEdgeRight : r.Style.Border.RightBorder = s
                    Case XlBordersIndex.xlEdgeTop : r.Style.Border.TopBorder = s
                    Case XlBordersIndex.xlEdgeBottom : r.Style.Border.BottomBorder = s
                    ' Inside vertical and inside horizontal both set ClosedXML's InsideBorder
                    ' here, so setting one also sets the other, unlike Excel, where they are
                    ' separate.
                    Case XlBordersIndex.xlInsideVertical : r.Style.Border.InsideBorder = s
                    Case XlBordersIndex.xlInsideHorizontal : r.Style.Border.InsideBorder = s
                    Case XlBordersIndex.xlDiagonalDown : r.Style.Border.DiagonalBorder = s : r.Style.Border.DiagonalDown = s <> XLBorderStyleValues.None
                    Case XlBordersIndex.xlDiagonalUp : r.Style.Border.DiagonalBorder = s : r.Style.Border.DiagonalUp = s <> XLBorderStyleValues.None
                End Select
            Next
        End Sub

        Public Property LineStyle As Object
            Get
                Return _lineStyle
            End Get
            Set(v As Object)
                _lineStyle = v
                Apply()
            End Set
        End Property

        Public Property Weight As Object
            Get
                Return _weight
            End Get
            Set(v As Object)
                _weight = v
                If CInt(_lineStyle) = XlLineStyle.xlLineStyleNone Then _lineStyle = XlLineStyle.xlContinuous
                Apply()
            End Set
        End Property

        Public Property Color As Object
        Public Property ColorIndex As Object
        Public Property ThemeColor As Object
        Public Property TintAndShade As Object = 0
    End Class

End Namespace
