' Stand-in for the maker's tab control (WINCER_Tab / PRISAREX_Tab), declared in namespace
' System.Windows.Forms as the add-in's designers name it: CustomTabControl is a TabControl that draws
' its own tabs in the shape of its DisplayStyle (TabStyle, the style names the designers use) with
' the colours, radius, padding, image alignment, hot tracking, focus mark and close button that its
' DisplayStyleProvider (TabStyleProvider) holds. Setting DisplayStyle loads that style's defaults
' into the provider; the designers then set the provider's values one by one.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace System.Windows.Forms

    Public Enum TabStyle
        Default3
        Chrome
        VS2005
        VisualStudio2005
        VS2010
        Office2010
        VisualStudio2010
        IE8
        Excel
        Dotnet
        Dictionary
        Colorful
        Wide
    End Enum

    Public Class CustomTabControl
        Inherits TabControl

        Private ReadOnly provider As TabStyleProvider
        Private style As TabStyle
        Private hotIndex As Integer = -1
        Private hotCloser As Boolean

        Public Sub New()
            provider = New TabStyleProvider(Me)
            DrawMode = TabDrawMode.OwnerDrawFixed
            DisplayStyle = TabStyle.Default3
        End Sub

        Public Property DisplayStyle As TabStyle
            Get
                Return style
            End Get
            Set(value As TabStyle)
                style = value
                provider.LoadDefaults(value)
                Invalidate()
            End Set
        End Property

        Public ReadOnly Property DisplayStyleProvider As TabStyleProvider
            Get
                Return provider
            End Get
        End Property

        Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
            If e.Index < 0 OrElse e.Index >= TabCount Then Return
            Dim g As Graphics = e.Graphics
            g.SmoothingMode = SmoothingMode.AntiAlias
            Dim page As TabPage = TabPages(e.Index)
            Dim bounds As Rectangle = GetTabRect(e.Index)
            Dim selected As Boolean = (e.Index = SelectedIndex)
            Dim hot As Boolean = provider.HotTrack AndAlso e.Index = hotIndex
            Dim enabled As Boolean = Me.Enabled AndAlso page.Enabled

            Using back As New SolidBrush(Parent_BackColor())
                g.FillRectangle(back, bounds)
            End Using

            Using path As GraphicsPath = TabShape(bounds)
                Using fill As New SolidBrush(WithOpacity(TabFillColor(e.Index, selected, hot, page)))
                    g.FillPath(fill, path)
                End Using
                Dim border As Color = If(selected, provider.BorderColorSelected, If(hot, provider.BorderColorHot, provider.BorderColor))
                Using pen As New Pen(border)
                    g.DrawPath(pen, path)
                End Using
            End Using

            If provider.FocusTrack AndAlso selected AndAlso Focused Then
                Using pen As New Pen(provider.BorderColorSelected, 2)
                    Dim y As Integer = If(Alignment = TabAlignment.Bottom, bounds.Bottom - 2, bounds.Top + 2)
                    g.DrawLine(pen, bounds.Left + provider.Radius \ 2 + 2, y, bounds.Right - provider.Radius \ 2 - 2, y)
                End Using
            End If

            Dim content As Rectangle = Rectangle.Inflate(bounds, -Math.Max(2, SlantWidth(bounds) \ 2), -2)
            If provider.ShowTabCloser Then
                Dim closer As Rectangle = CloserRect(bounds)
                content.Width = Math.Max(0, closer.Left - content.Left)
                Using pen As New Pen(If(hot AndAlso hotCloser, provider.CloserColorActive, provider.CloserColor), 2)
                    g.DrawLine(pen, closer.Left, closer.Top, closer.Right, closer.Bottom)
                    g.DrawLine(pen, closer.Left, closer.Bottom, closer.Right, closer.Top)
                End Using
            End If

            Dim image As Image = PageImage(page)
            If image IsNot Nothing Then
                Dim imageRect As Rectangle = AlignedRect(content, image.Size, provider.ImageAlign)
                g.DrawImage(image, imageRect)
                If imageRect.Left < content.Left + content.Width \ 2 Then
                    content.Width -= imageRect.Right + 2 - content.Left
                    content.X = imageRect.Right + 2
                Else
                    content.Width = Math.Max(0, imageRect.Left - 2 - content.Left)
                End If
            End If

            Dim textColor As Color = If(Not enabled, provider.TextColorDisabled, If(selected, provider.TextColorSelected, provider.TextColor))
            TextRenderer.DrawText(g, page.Text, Font, content, textColor,
                                  TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine)
            MyBase.OnDrawItem(e)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim index As Integer = TabAt(e.Location)
            Dim overCloser As Boolean = index >= 0 AndAlso provider.ShowTabCloser AndAlso CloserRect(GetTabRect(index)).Contains(e.Location)
            If index <> hotIndex OrElse overCloser <> hotCloser Then
                hotIndex = index
                hotCloser = overCloser
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            MyBase.OnMouseLeave(e)
            If hotIndex <> -1 Then
                hotIndex = -1
                hotCloser = False
                Invalidate()
            End If
        End Sub

        ''' <summary>A click on a tab's close mark removes that tab page.</summary>
        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            Dim index As Integer = TabAt(e.Location)
            If provider.ShowTabCloser AndAlso index >= 0 AndAlso e.Button = MouseButtons.Left AndAlso
               CloserRect(GetTabRect(index)).Contains(e.Location) Then
                TabPages.RemoveAt(index)
                hotIndex = -1
                Return
            End If
            MyBase.OnMouseClick(e)
        End Sub

        Friend Sub ApplyPadding(value As Point)
            MyBase.Padding = value
        End Sub

        Private Function TabAt(location As Point) As Integer
            For i As Integer = 0 To TabCount - 1
                If GetTabRect(i).Contains(location) Then Return i
            Next
            Return -1
        End Function

        Private Function Parent_BackColor() As Color
            If Parent IsNot Nothing Then Return Parent.BackColor
            Return SystemColors.Control
        End Function

        Private Function TabFillColor(index As Integer, selected As Boolean, hot As Boolean, page As TabPage) As Color
            Dim baseColor As Color
            Select Case style
                Case TabStyle.Colorful
                    Dim palette As Color() = {Color.FromArgb(255, 220, 160), Color.FromArgb(190, 225, 255), Color.FromArgb(200, 240, 200),
                                              Color.FromArgb(240, 200, 240), Color.FromArgb(255, 240, 170), Color.FromArgb(210, 210, 250)}
                    baseColor = palette(index Mod palette.Length)
                    If selected Then Return ControlPaint.Light(baseColor, 0.6!)
                    Return If(hot, ControlPaint.Light(baseColor), baseColor)
                Case TabStyle.Excel, TabStyle.Dictionary
                    baseColor = SystemColors.ControlLight
                Case TabStyle.VS2005, TabStyle.VisualStudio2005, TabStyle.VS2010, TabStyle.VisualStudio2010, TabStyle.Office2010
                    baseColor = Color.FromArgb(214, 223, 238)
                Case Else
                    baseColor = SystemColors.Control
            End Select
            If selected Then
                If page.UseVisualStyleBackColor OrElse page.BackColor = Color.Transparent Then Return SystemColors.Window
                Return page.BackColor
            End If
            Return If(hot, ControlPaint.Light(baseColor), baseColor)
        End Function

        Private Function WithOpacity(c As Color) As Color
            Dim alpha As Integer = CInt(Math.Round(Math.Max(0.0!, Math.Min(1.0!, provider.Opacity)) * 255))
            Return Color.FromArgb(alpha, c)
        End Function

        ''' <summary>How far the sides of a slanted tab lean in.</summary>
        Private Function SlantWidth(bounds As Rectangle) As Integer
            Select Case style
                Case TabStyle.Chrome, TabStyle.VS2005, TabStyle.VisualStudio2005, TabStyle.Excel
                    Return Math.Min(Math.Max(0, provider.Overlap), bounds.Width \ 3)
                Case Else
                    Return 0
            End Select
        End Function

        Private Function TabShape(bounds As Rectangle) As GraphicsPath
            Dim r As New Rectangle(bounds.X, bounds.Y, bounds.Width - 1, bounds.Height - 1)
            Dim slant As Integer = SlantWidth(bounds)
            Dim leftInset As Integer = slant \ 2
            Dim rightInset As Integer = slant \ 2
            If style = TabStyle.VS2005 OrElse style = TabStyle.VisualStudio2005 Then leftInset = slant : rightInset = 0
            Dim lt As Integer = r.Left + leftInset
            Dim rt As Integer = r.Right - rightInset
            Dim radius As Integer = 0
            Select Case style
                Case TabStyle.Chrome, TabStyle.IE8, TabStyle.VS2010, TabStyle.VisualStudio2010, TabStyle.Office2010, TabStyle.Colorful
                    radius = provider.Radius
                Case TabStyle.Wide, TabStyle.Dictionary
                    radius = provider.Radius \ 4
            End Select
            radius = Math.Max(0, Math.Min(radius, Math.Min((rt - lt) \ 2, r.Height \ 2)))
            ' Drawn with the open edge at the bottom, then mirrored for tabs along the bottom.
            Dim path As New GraphicsPath()
            path.AddLine(r.Left, r.Bottom, lt, r.Top + radius)
            If radius > 0 Then
                path.AddArc(lt, r.Top, radius * 2, radius * 2, 180, 90)
                path.AddArc(rt - radius * 2, r.Top, radius * 2, radius * 2, 270, 90)
            Else
                path.AddLine(lt, r.Top, rt, r.Top)
            End If
            path.AddLine(rt, r.Top + radius, r.Right, r.Bottom)
            If Alignment = TabAlignment.Bottom Then
                Using flip As New Matrix(1, 0, 0, -1, 0, r.Top + r.Bottom)
                    path.Transform(flip)
                End Using
            End If
            Return path
        End Function

        Private Function CloserRect(bounds As Rectangle) As Rectangle
            Dim size As Integer = Math.Max(6, Math.Min(8, bounds.Height \ 3))
            Dim right As Integer = bounds.Right - Math.Max(6, SlantWidth(bounds) \ 2 + 4)
            Return New Rectangle(right - size, bounds.Top + (bounds.Height - size) \ 2, size, size)
        End Function

        Private Function PageImage(page As TabPage) As Image
            If ImageList Is Nothing Then Return Nothing
            If page.ImageIndex >= 0 AndAlso page.ImageIndex < ImageList.Images.Count Then Return ImageList.Images(page.ImageIndex)
            If Not String.IsNullOrEmpty(page.ImageKey) AndAlso ImageList.Images.ContainsKey(page.ImageKey) Then Return ImageList.Images(page.ImageKey)
            Return Nothing
        End Function

        Private Shared Function AlignedRect(area As Rectangle, size As Size, align As ContentAlignment) As Rectangle
            Dim x As Integer = area.Left
            Dim y As Integer = area.Top + (area.Height - size.Height) \ 2
            Select Case align
                Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter
                    x = area.Left + (area.Width - size.Width) \ 2
                Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                    x = area.Right - size.Width
            End Select
            Select Case align
                Case ContentAlignment.TopLeft, ContentAlignment.TopCenter, ContentAlignment.TopRight
                    y = area.Top
                Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight
                    y = area.Bottom - size.Height
            End Select
            Return New Rectangle(x, y, size.Width, size.Height)
        End Function

    End Class

    ''' <summary>The look of a CustomTabControl's tabs: what its DisplayStyleProvider property holds.</summary>
    Public Class TabStyleProvider

        Private ReadOnly owner As CustomTabControl
        Private _borderColor, _borderColorHot, _borderColorSelected As Color
        Private _closerColor, _closerColorActive As Color
        Private _textColor, _textColorDisabled, _textColorSelected As Color
        Private _focusTrack, _hotTrack, _showTabCloser As Boolean
        Private _imageAlign As ContentAlignment
        Private _opacity As Single
        Private _overlap, _radius As Integer
        Private _padding As Point

        Friend Sub New(owner As CustomTabControl)
            Me.owner = owner
        End Sub

        ''' <summary>Each style's starting values.</summary>
        Friend Sub LoadDefaults(style As TabStyle)
            _borderColor = SystemColors.ControlDark
            _borderColorHot = SystemColors.ControlDark
            _borderColorSelected = Color.FromArgb(127, 157, 185)
            _closerColor = Color.DarkGray
            _closerColorActive = Color.Black
            _textColor = SystemColors.ControlText
            _textColorDisabled = SystemColors.ControlDark
            _textColorSelected = SystemColors.ControlText
            _focusTrack = False
            _hotTrack = True
            _showTabCloser = False
            _imageAlign = ContentAlignment.MiddleLeft
            _opacity = 1.0!
            _overlap = 0
            _radius = 2
            _padding = New Point(6, 3)
            Select Case style
                Case TabStyle.Chrome
                    _overlap = 16 : _radius = 16 : _padding = New Point(7, 5) : _closerColorActive = Color.White
                Case TabStyle.VS2005, TabStyle.VisualStudio2005, TabStyle.Excel
                    _overlap = 12 : _radius = 0 : _padding = New Point(12, 3)
                Case TabStyle.VS2010, TabStyle.VisualStudio2010, TabStyle.Office2010
                    _radius = 3 : _padding = New Point(8, 4)
                Case TabStyle.IE8
                    _radius = 4 : _padding = New Point(8, 4) : _showTabCloser = True
                Case TabStyle.Wide
                    _radius = 8 : _padding = New Point(14, 4)
            End Select
            owner.ApplyPadding(_padding)
        End Sub

        Public Property BorderColor As Color
            Get
                Return _borderColor
            End Get
            Set(value As Color)
                _borderColor = value : owner.Invalidate()
            End Set
        End Property

        Public Property BorderColorHot As Color
            Get
                Return _borderColorHot
            End Get
            Set(value As Color)
                _borderColorHot = value : owner.Invalidate()
            End Set
        End Property

        Public Property BorderColorSelected As Color
            Get
                Return _borderColorSelected
            End Get
            Set(value As Color)
                _borderColorSelected = value : owner.Invalidate()
            End Set
        End Property

        Public Property CloserColor As Color
            Get
                Return _closerColor
            End Get
            Set(value As Color)
                _closerColor = value : owner.Invalidate()
            End Set
        End Property

        Public Property CloserColorActive As Color
            Get
                Return _closerColorActive
            End Get
            Set(value As Color)
                _closerColorActive = value : owner.Invalidate()
            End Set
        End Property

        Public Property TextColor As Color
            Get
                Return _textColor
            End Get
            Set(value As Color)
                _textColor = value : owner.Invalidate()
            End Set
        End Property

        Public Property TextColorDisabled As Color
            Get
                Return _textColorDisabled
            End Get
            Set(value As Color)
                _textColorDisabled = value : owner.Invalidate()
            End Set
        End Property

        Public Property TextColorSelected As Color
            Get
                Return _textColorSelected
            End Get
            Set(value As Color)
                _textColorSelected = value : owner.Invalidate()
            End Set
        End Property

        ''' <summary>Marks the selected tab while the control has the focus.</summary>
        Public Property FocusTrack As Boolean
            Get
                Return _focusTrack
            End Get
            Set(value As Boolean)
                _focusTrack = value : owner.Invalidate()
            End Set
        End Property

        ''' <summary>Highlights the tab under the mouse.</summary>
        Public Property HotTrack As Boolean
            Get
                Return _hotTrack
            End Get
            Set(value As Boolean)
                _hotTrack = value : owner.Invalidate()
            End Set
        End Property

        ''' <summary>Draws a close mark on every tab; a click on it removes the tab page.</summary>
        Public Property ShowTabCloser As Boolean
            Get
                Return _showTabCloser
            End Get
            Set(value As Boolean)
                _showTabCloser = value : owner.Invalidate()
            End Set
        End Property

        Public Property ImageAlign As ContentAlignment
            Get
                Return _imageAlign
            End Get
            Set(value As ContentAlignment)
                _imageAlign = value : owner.Invalidate()
            End Set
        End Property

        ''' <summary>From 0 (clear) to 1 (solid): how solid the tabs' fill is.</summary>
        Public Property Opacity As Single
            Get
                Return _opacity
            End Get
            Set(value As Single)
                _opacity = value : owner.Invalidate()
            End Set
        End Property

        ''' <summary>How far a slanted tab's sides lean in.</summary>
        Public Property Overlap As Integer
            Get
                Return _overlap
            End Get
            Set(value As Integer)
                _overlap = value : owner.Invalidate()
            End Set
        End Property

        ''' <summary>The radius of a rounded tab's top corners.</summary>
        Public Property Radius As Integer
            Get
                Return _radius
            End Get
            Set(value As Integer)
                _radius = value : owner.Invalidate()
            End Set
        End Property

        ''' <summary>The room around a tab's text and image (the tab control's own Padding).</summary>
        Public Property Padding As Point
            Get
                Return _padding
            End Get
            Set(value As Point)
                _padding = value
                owner.ApplyPadding(value)
                owner.Invalidate()
            End Set
        End Property

    End Class

End Namespace
