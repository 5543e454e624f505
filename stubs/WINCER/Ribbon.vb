' Stand-in for the open-source WinForms ribbon control that two of the add-in's forms host
' (FrmNavigate, Frm_TC_ViewSchedules), declared in namespace System.Windows.Forms as they name it.
' Ribbon draws its tabs (RibbonTab), the selected tab's panels (RibbonPanel, caption at the bottom)
' and their buttons (RibbonButton: large with Image, else small with SmallImage, three to a column).
' A click on an enabled button raises its Click; a DropDown-style button opens a menu of its
' DropDownItems, whose clicks raise theirs. Colours come from ThemeColor and from the
' Theme.ColorTable, which ReadThemeIniFile fills from "Name=Value" lines of an .ini text; the names it
' draws with are those in RibbonColorTable.Names.
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Globalization

Namespace System.Windows.Forms

    Public Enum RibbonTheme
        Blue
    End Enum

    Public Enum RibbonOrbStyle
        Office_2013
    End Enum

    Public Enum RibbonButtonStyle
        Normal
        DropDown
    End Enum

    ''' <summary>Where a drop-down item's own sub-menu opens.</summary>
    Public Enum RibbonArrowDirection
        Down
        Left
    End Enum

    ''' <summary>A list that tells its owner when it changes, so the ribbon repaints.</summary>
    Public Class RibbonCollection(Of T)
        Inherits Collection(Of T)

        Private ReadOnly changed As Action

        Friend Sub New(changed As Action)
            Me.changed = changed
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
            changed()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            changed()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As T)
            MyBase.SetItem(index, item)
            changed()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            changed()
        End Sub

    End Class

    Public Class RibbonItem

        Private _text As String = ""
        Private _image, _smallImage As Image
        Private _enabled As Boolean = True
        Private _visible As Boolean = True
        Private _toolTip As String = ""
        Friend Owner As Ribbon

        Public Event Click As EventHandler

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "") : Changed()
            End Set
        End Property

        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value : Changed()
            End Set
        End Property

        Public Property SmallImage As Image
            Get
                Return _smallImage
            End Get
            Set(value As Image)
                _smallImage = value : Changed()
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value : Changed()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value : Changed()
            End Set
        End Property

        Public Property ToolTip As String
            Get
                Return _toolTip
            End Get
            Set(value As String)
                _toolTip = If(value, "")
            End Set
        End Property

        Friend Sub PerformClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub

        Protected Sub Changed()
            If Owner IsNot Nothing Then Owner.Invalidate()
        End Sub

    End Class

    Public Class RibbonButton
        Inherits RibbonItem

        Private _style As RibbonButtonStyle
        Private ReadOnly _dropDownItems As RibbonCollection(Of RibbonItem)

        Public Sub New()
            _dropDownItems = New RibbonCollection(Of RibbonItem)(AddressOf Changed)
        End Sub

        Public Property Style As RibbonButtonStyle
            Get
                Return _style
            End Get
            Set(value As RibbonButtonStyle)
                _style = value : Changed()
            End Set
        End Property

        Public ReadOnly Property DropDownItems As RibbonCollection(Of RibbonItem)
            Get
                Return _dropDownItems
            End Get
        End Property

        Public Property DropDownArrowDirection As RibbonArrowDirection

    End Class

    Public Class RibbonPanel

        Private _text As String = ""
        Private _enabled As Boolean = True
        Private _buttonMoreVisible As Boolean = True
        Private ReadOnly _items As RibbonCollection(Of RibbonItem)
        Friend Owner As Ribbon

        Public Sub New()
            _items = New RibbonCollection(Of RibbonItem)(AddressOf Changed)
        End Sub

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "") : Changed()
            End Set
        End Property

        ''' <summary>A disabled panel draws its buttons grey and ignores their clicks.</summary>
        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value : Changed()
            End Set
        End Property

        ''' <summary>Draws the small corner mark of a panel that offers more.</summary>
        Public Property ButtonMoreVisible As Boolean
            Get
                Return _buttonMoreVisible
            End Get
            Set(value As Boolean)
                _buttonMoreVisible = value : Changed()
            End Set
        End Property

        Public ReadOnly Property Items As RibbonCollection(Of RibbonItem)
            Get
                Return _items
            End Get
        End Property

        Private Sub Changed()
            If Owner IsNot Nothing Then Owner.Invalidate()
        End Sub

    End Class

    Public Class RibbonTab

        Private _text As String = ""
        Private ReadOnly _panels As RibbonCollection(Of RibbonPanel)
        Friend Owner As Ribbon

        Public Sub New()
            _panels = New RibbonCollection(Of RibbonPanel)(AddressOf Changed)
        End Sub

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "") : Changed()
            End Set
        End Property

        Public ReadOnly Property Panels As RibbonCollection(Of RibbonPanel)
            Get
                Return _panels
            End Get
        End Property

        Private Sub Changed()
            If Owner IsNot Nothing Then Owner.Invalidate()
        End Sub

    End Class

    ''' <summary>The drop-down of the ribbon's orb button.</summary>
    Public Class RibbonOrbDropDown
        Inherits Control

        ''' <summary>
        ''' BorderRoundness is only stored in this stub. Nothing reads it, and this drop-down is
        ''' never shown or drawn. The library's orb drop-down is a drawn menu whose corners follow
        ''' this value.
        ''' </summary>
        Public Property BorderRoundness As Integer = 8

    End Class

    ''' <summary>Holds the theme: the colours the ribbon draws with.</summary>
    Public NotInheritable Class Theme

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property ColorTable As New RibbonColorTable()

    End Class

    Public Class RibbonColorTable

        ''' <summary>The colour names the ribbon draws with.</summary>
        Public Shared ReadOnly Names As String() = {
            "RibbonBackground", "TabSelected", "TabText", "PanelBackground", "PanelBorder",
            "PanelCaption", "PanelCaptionText", "ButtonText", "ButtonHot", "ButtonPressed", "ButtonBorder"}

        Private ReadOnly colors As New Dictionary(Of String, Color)(StringComparer.OrdinalIgnoreCase)

        Friend Event ColorsChanged As EventHandler

        ''' <summary>
        ''' Reads the text of a theme .ini file: "Name=Value" lines, a value being #RRGGBB, #AARRGGBB,
        ''' "R,G,B", "A,R,G,B" or a colour name. Section headers, comments and other lines are passed
        ''' over. The colours read replace those of the same name.
        ''' </summary>
        Public Sub ReadThemeIniFile(iniText As String)
            If iniText Is Nothing Then Return
            For Each rawLine As String In iniText.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
                Dim line As String = rawLine.Trim()
                If line.Length = 0 OrElse line.StartsWith(";") OrElse line.StartsWith("#") OrElse line.StartsWith("[") Then Continue For
                Dim eq As Integer = line.IndexOf("="c)
                If eq <= 0 Then Continue For
                Dim value As Color
                If TryParseColor(line.Substring(eq + 1).Trim(), value) Then colors(line.Substring(0, eq).Trim()) = value
            Next
            RaiseEvent ColorsChanged(Me, EventArgs.Empty)
        End Sub

        Friend Function GetColor(name As String, fallback As Color) As Color
            Dim value As Color
            If colors.TryGetValue(name, value) Then Return value
            Return fallback
        End Function

        Private Shared Function TryParseColor(text As String, ByRef value As Color) As Boolean
            Try
                If text.StartsWith("#") Then
                    Dim argb As Integer = Integer.Parse(text.Substring(1), NumberStyles.HexNumber, CultureInfo.InvariantCulture)
                    value = If(text.Length = 7, Color.FromArgb(255, Color.FromArgb(argb)), Color.FromArgb(argb))
                    Return text.Length = 7 OrElse text.Length = 9
                End If
                Dim parts As String() = text.Split(","c)
                If parts.Length = 3 OrElse parts.Length = 4 Then
                    Dim n As Integer() = Array.ConvertAll(parts, Function(p) Integer.Parse(p.Trim(), CultureInfo.InvariantCulture))
                    value = If(n.Length = 3, Color.FromArgb(n(0), n(1), n(2)), Color.FromArgb(n(0), n(1), n(2), n(3)))
                    Return True
                End If
                value = Color.FromName(text)
                Return value.IsKnownColor
            Catch
                Return False
            End Try
        End Function

    End Class

    Public Class Ribbon
        Inherits Control

        Private Const LargeImage As Integer = 32
        Private Const SmallImageSize As Integer = 16
        Private Const CaptionHeight As Integer = 18

        Private ReadOnly _tabs As RibbonCollection(Of RibbonTab)
        Private ReadOnly _orbDropDown As New RibbonOrbDropDown()
        Private ReadOnly tip As New ToolTip()
        Private _minimized As Boolean
        Private _orbImage As Image
        Private _orbVisible As Boolean = True
        Private _tabFont As Font
        Private _tabsMargin As New Padding(12, 26, 20, 0)
        Private _tabSpacing As Integer = 6
        Private _themeColor As RibbonTheme
        Private activeTab As RibbonTab
        Private hotItem, pressedItem As RibbonItem

        Public Sub New()
            _tabs = New RibbonCollection(Of RibbonTab)(AddressOf Invalidate)
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            Dock = DockStyle.Top
            Height = 140
            AddHandler Theme.ColorTable.ColorsChanged, AddressOf ThemeChanged
        End Sub

        Public ReadOnly Property Tabs As RibbonCollection(Of RibbonTab)
            Get
                Return _tabs
            End Get
        End Property

        ''' <summary>A minimized ribbon shows its tab headers only.</summary>
        Public Property Minimized As Boolean
            Get
                Return _minimized
            End Get
            Set(value As Boolean)
                _minimized = value : Invalidate()
            End Set
        End Property

        Public ReadOnly Property OrbDropDown As RibbonOrbDropDown
            Get
                Return _orbDropDown
            End Get
        End Property

        Public Property OrbImage As Image
            Get
                Return _orbImage
            End Get
            Set(value As Image)
                _orbImage = value : Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' OrbStyle is only stored in this stub. OnPaint always draws the orb as a filled circle in
        ''' the TabText colour, whatever the style, unlike the library, whose renderer draws the orb
        ''' differently for each style.
        ''' </summary>
        Public Property OrbStyle As RibbonOrbStyle

        ''' <summary>Draws the round orb button left of the tab headers.</summary>
        Public Property OrbVisible As Boolean
            Get
                Return _orbVisible
            End Get
            Set(value As Boolean)
                _orbVisible = value : Invalidate()
            End Set
        End Property

        Public Property RibbonTabFont As Font
            Get
                Return If(_tabFont, Font)
            End Get
            Set(value As Font)
                _tabFont = value : Invalidate()
            End Set
        End Property

        ''' <summary>Left: where the first tab header starts; Bottom: extra room under the headers.</summary>
        Public Property TabsMargin As Padding
            Get
                Return _tabsMargin
            End Get
            Set(value As Padding)
                _tabsMargin = value : Invalidate()
            End Set
        End Property

        Public Property TabSpacing As Integer
            Get
                Return _tabSpacing
            End Get
            Set(value As Integer)
                _tabSpacing = value : Invalidate()
            End Set
        End Property

        Public Property ThemeColor As RibbonTheme
            Get
                Return _themeColor
            End Get
            Set(value As RibbonTheme)
                _themeColor = value : Invalidate()
            End Set
        End Property

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                RemoveHandler Theme.ColorTable.ColorsChanged, AddressOf ThemeChanged
                tip.Dispose()
                _orbDropDown.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private Sub ThemeChanged(sender As Object, e As EventArgs)
            If IsHandleCreated AndAlso Not IsDisposed Then BeginInvoke(New MethodInvoker(AddressOf Invalidate))
        End Sub

        ' ---- colours ----

        Private Function Palette(name As String) As Color
            Dim blue As Boolean = (_themeColor = RibbonTheme.Blue)
            Dim fallback As Color
            Select Case name
                Case "RibbonBackground" : fallback = If(blue, Color.FromArgb(191, 219, 255), Color.FromArgb(225, 225, 225))
                Case "TabSelected", "PanelBackground" : fallback = If(blue, Color.FromArgb(227, 239, 255), Color.FromArgb(245, 245, 245))
                Case "TabText", "ButtonText", "PanelCaptionText" : fallback = If(blue, Color.FromArgb(21, 66, 139), Color.Black)
                Case "PanelBorder", "ButtonBorder" : fallback = If(blue, Color.FromArgb(141, 178, 227), Color.FromArgb(180, 180, 180))
                Case "PanelCaption" : fallback = If(blue, Color.FromArgb(194, 216, 241), Color.FromArgb(230, 230, 230))
                Case "ButtonHot" : fallback = Color.FromArgb(255, 231, 162)
                Case "ButtonPressed" : fallback = Color.FromArgb(251, 200, 120)
                Case Else : fallback = SystemColors.Control
            End Select
            Return Theme.ColorTable.GetColor(name, fallback)
        End Function

        ' ---- layout ----

        Private Class ItemBox
            Public Item As RibbonItem
            Public Bounds As Rectangle
            Public Large As Boolean
            Public Enabled As Boolean
        End Class

        Private Class PanelBox
            Public Panel As RibbonPanel
            Public Bounds As Rectangle
        End Class

        Private Function TabHeight() As Integer
            Return RibbonTabFont.Height + 8
        End Function

        Private Function OrbRect() As Rectangle
            Dim h As Integer = TabHeight()
            Return New Rectangle(4, 2, h + 16, h - 2)
        End Function

        Private Function TabRects() As List(Of KeyValuePair(Of RibbonTab, Rectangle))
            Dim result As New List(Of KeyValuePair(Of RibbonTab, Rectangle))
            Dim x As Integer = _tabsMargin.Left + If(_orbVisible, OrbRect().Right, 0)
            For Each t As RibbonTab In _tabs
                t.Owner = Me
                Dim w As Integer = TextRenderer.MeasureText(t.Text, RibbonTabFont).Width + 16
                result.Add(New KeyValuePair(Of RibbonTab, Rectangle)(t, New Rectangle(x, 2, w, TabHeight())))
                x += w + _tabSpacing
            Next
            Return result
        End Function

        Private Function SelectedTab() As RibbonTab
            If activeTab Is Nothing OrElse Not _tabs.Contains(activeTab) Then activeTab = If(_tabs.Count > 0, _tabs(0), Nothing)
            Return activeTab
        End Function

        Private Function PanelArea() As Rectangle
            Dim top As Integer = 2 + TabHeight() + Math.Max(0, _tabsMargin.Bottom)
            Return New Rectangle(0, top, Width - 1, Math.Max(0, Height - top - 1))
        End Function

        ''' <summary>Places the selected tab's panels and their visible buttons.</summary>
        Private Sub LayoutPanels(panels As List(Of PanelBox), items As List(Of ItemBox))
            Dim tab As RibbonTab = SelectedTab()
            If tab Is Nothing OrElse _minimized Then Return
            Dim area As Rectangle = PanelArea()
            Dim top As Integer = area.Top + 3
            Dim contentHeight As Integer = Math.Max(SmallImageSize * 3, area.Height - CaptionHeight - 8)
            Dim rowHeight As Integer = contentHeight \ 3
            Dim x As Integer = area.Left + 3
            For Each p As RibbonPanel In tab.Panels
                p.Owner = Me
                Dim start As Integer = x
                x += 4
                Dim column As New List(Of RibbonItem)
                Dim flush As Action =
                    Sub()
                        If column.Count = 0 Then Return
                        Dim w As Integer = 0
                        For Each it As RibbonItem In column
                            w = Math.Max(w, SmallImageSize + 12 + TextRenderer.MeasureText(it.Text, Font).Width + If(IsDropDown(it), 10, 0))
                        Next
                        For i As Integer = 0 To column.Count - 1
                            items.Add(New ItemBox With {.Item = column(i), .Large = False, .Enabled = p.Enabled AndAlso column(i).Enabled,
                                                        .Bounds = New Rectangle(x, top + i * rowHeight, w, rowHeight - 1)})
                        Next
                        x += w + 2
                        column.Clear()
                    End Sub
                For Each it As RibbonItem In p.Items
                    it.Owner = Me
                    If Not it.Visible Then Continue For
                    OwnDropDown(it)
                    If it.Image IsNot Nothing Then
                        flush()
                        Dim w As Integer = Math.Max(LargeImage + 8, Math.Min(90, TextRenderer.MeasureText(it.Text, Font).Width) + 10)
                        items.Add(New ItemBox With {.Item = it, .Large = True, .Enabled = p.Enabled AndAlso it.Enabled,
                                                    .Bounds = New Rectangle(x, top, w, contentHeight)})
                        x += w + 2
                    Else
                        column.Add(it)
                        If column.Count = 3 Then flush()
                    End If
                Next
                flush()
                Dim captionWidth As Integer = TextRenderer.MeasureText(p.Text, Font).Width + 12
                x = Math.Max(x + 4, start + captionWidth)
                panels.Add(New PanelBox With {.Panel = p, .Bounds = New Rectangle(start, area.Top + 2, x - start, area.Height - 4)})
                x += 3
            Next
        End Sub

        Private Sub OwnDropDown(item As RibbonItem)
            Dim button As RibbonButton = TryCast(item, RibbonButton)
            If button Is Nothing Then Return
            For Each child As RibbonItem In button.DropDownItems
                child.Owner = Me
                OwnDropDown(child)
            Next
        End Sub

        Private Shared Function IsDropDown(item As RibbonItem) As Boolean
            Dim button As RibbonButton = TryCast(item, RibbonButton)
            Return button IsNot Nothing AndAlso button.Style = RibbonButtonStyle.DropDown
        End Function

        ' ---- painting ----

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.SmoothingMode = SmoothingMode.AntiAlias
            Using b As New SolidBrush(Palette("RibbonBackground"))
                g.FillRectangle(b, ClientRectangle)
            End Using

            If _orbVisible Then
                Dim orb As Rectangle = OrbRect()
                Using b As New SolidBrush(Palette("TabText"))
                    g.FillEllipse(b, orb)
                End Using
                If _orbImage IsNot Nothing Then
                    Dim s As Integer = Math.Min(orb.Height - 4, SmallImageSize)
                    g.DrawImage(_orbImage, orb.Left + (orb.Width - s) \ 2, orb.Top + (orb.Height - s) \ 2, s, s)
                End If
            End If

            Dim selected As RibbonTab = SelectedTab()
            For Each pair In TabRects()
                If pair.Key Is selected Then
                    Using b As New SolidBrush(Palette("TabSelected")), p As New Pen(Palette("PanelBorder"))
                        g.FillRectangle(b, pair.Value.X, pair.Value.Y, pair.Value.Width, pair.Value.Height + 2)
                        g.DrawLines(p, {New Point(pair.Value.Left, pair.Value.Bottom), New Point(pair.Value.Left, pair.Value.Top),
                                        New Point(pair.Value.Right, pair.Value.Top), New Point(pair.Value.Right, pair.Value.Bottom)})
                    End Using
                End If
                TextRenderer.DrawText(g, pair.Key.Text, RibbonTabFont, pair.Value, Palette("TabText"),
                                      TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine)
            Next
            If _minimized Then Return

            Dim area As Rectangle = PanelArea()
            Using b As New SolidBrush(Palette("TabSelected")), p As New Pen(Palette("PanelBorder"))
                g.FillRectangle(b, area)
                g.DrawRectangle(p, area)
            End Using

            Dim panels As New List(Of PanelBox)
            Dim items As New List(Of ItemBox)
            LayoutPanels(panels, items)
            For Each pb As PanelBox In panels
                Dim r As Rectangle = pb.Bounds
                Dim caption As New Rectangle(r.Left, r.Bottom - CaptionHeight, r.Width, CaptionHeight)
                Using b As New SolidBrush(Palette("PanelBackground")), cb As New SolidBrush(Palette("PanelCaption")), p As New Pen(Palette("PanelBorder"))
                    g.FillRectangle(b, r)
                    g.FillRectangle(cb, caption)
                    g.DrawRectangle(p, r)
                End Using
                TextRenderer.DrawText(g, pb.Panel.Text, Font, caption, If(pb.Panel.Enabled, Palette("PanelCaptionText"), SystemColors.GrayText),
                                      TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine)
                If pb.Panel.ButtonMoreVisible Then
                    Using p As New Pen(Palette("PanelCaptionText"))
                        g.DrawRectangle(p, caption.Right - 10, caption.Top + 5, 6, 6)
                    End Using
                End If
            Next

            For Each ib As ItemBox In items
                DrawItem(g, ib)
            Next
        End Sub

        Private Sub DrawItem(g As Graphics, ib As ItemBox)
            Dim r As Rectangle = ib.Bounds
            If ib.Enabled AndAlso (ib.Item Is hotItem OrElse ib.Item Is pressedItem) Then
                Using b As New SolidBrush(Palette(If(ib.Item Is pressedItem, "ButtonPressed", "ButtonHot"))), p As New Pen(Palette("ButtonBorder"))
                    g.FillRectangle(b, r)
                    g.DrawRectangle(p, r)
                End Using
            End If
            Dim textColor As Color = If(ib.Enabled, Palette("ButtonText"), SystemColors.GrayText)
            Dim dropDown As Boolean = IsDropDown(ib.Item)
            If ib.Large Then
                Dim imageRect As New Rectangle(r.Left + (r.Width - LargeImage) \ 2, r.Top + 4, LargeImage, LargeImage)
                DrawImage(g, ib.Item.Image, imageRect, ib.Enabled)
                Dim textRect As New Rectangle(r.Left + 2, imageRect.Bottom + 2, r.Width - 4, r.Bottom - imageRect.Bottom - If(dropDown, 12, 4))
                TextRenderer.DrawText(g, ib.Item.Text, Font, textRect, textColor,
                                      TextFormatFlags.HorizontalCenter Or TextFormatFlags.Top Or TextFormatFlags.WordBreak)
                If dropDown Then DrawArrow(g, New Point(r.Left + r.Width \ 2, r.Bottom - 8), textColor)
            Else
                Dim imageRect As New Rectangle(r.Left + 3, r.Top + (r.Height - SmallImageSize) \ 2, SmallImageSize, SmallImageSize)
                DrawImage(g, If(ib.Item.SmallImage, ib.Item.Image), imageRect, ib.Enabled)
                Dim textRect As New Rectangle(imageRect.Right + 4, r.Top, r.Right - imageRect.Right - If(dropDown, 14, 4), r.Height)
                TextRenderer.DrawText(g, ib.Item.Text, Font, textRect, textColor, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine)
                If dropDown Then DrawArrow(g, New Point(r.Right - 7, r.Top + r.Height \ 2), textColor)
            End If
        End Sub

        Private Shared Sub DrawImage(g As Graphics, image As Image, r As Rectangle, enabled As Boolean)
            If image Is Nothing Then Return
            If enabled Then
                g.DrawImage(image, r)
            Else
                Using bmp As New Bitmap(image, r.Size)
                    ControlPaint.DrawImageDisabled(g, bmp, r.Left, r.Top, Color.Transparent)
                End Using
            End If
        End Sub

        Private Shared Sub DrawArrow(g As Graphics, center As Point, c As Color)
            Using b As New SolidBrush(c)
                g.FillPolygon(b, {New Point(center.X - 3, center.Y - 1), New Point(center.X + 4, center.Y - 1), New Point(center.X, center.Y + 3)})
            End Using
        End Sub

        ' ---- mouse ----

        Private Function ItemAt(location As Point) As ItemBox
            Dim panels As New List(Of PanelBox)
            Dim items As New List(Of ItemBox)
            LayoutPanels(panels, items)
            For Each ib As ItemBox In items
                If ib.Bounds.Contains(location) Then Return ib
            Next
            Return Nothing
        End Function

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim ib As ItemBox = ItemAt(e.Location)
            Dim item As RibbonItem = If(ib IsNot Nothing AndAlso ib.Enabled, ib.Item, Nothing)
            If item IsNot hotItem Then
                hotItem = item
                tip.SetToolTip(Me, If(item IsNot Nothing, item.ToolTip, ""))
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            MyBase.OnMouseLeave(e)
            If hotItem IsNot Nothing OrElse pressedItem IsNot Nothing Then
                hotItem = Nothing
                pressedItem = Nothing
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button <> MouseButtons.Left Then Return
            For Each pair In TabRects()
                If pair.Value.Contains(e.Location) Then
                    activeTab = pair.Key
                    Invalidate()
                    Return
                End If
            Next
            ' A press on the orb falls through to ItemAt here and does nothing, because OrbRect
            ' lies above PanelArea. The library's ribbon opens its OrbDropDown when the orb is
            ' clicked.
            Dim ib As ItemBox = ItemAt(e.Location)
            If ib IsNot Nothing AndAlso ib.Enabled Then
                pressedItem = ib.Item
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim pressed As RibbonItem = pressedItem
            pressedItem = Nothing
            If pressed Is Nothing Then Return
            Invalidate()
            Dim ib As ItemBox = ItemAt(e.Location)
            If ib Is Nothing OrElse ib.Item IsNot pressed OrElse Not ib.Enabled Then Return
            If IsDropDown(pressed) Then
                Dim menu As New ContextMenuStrip()
                AddMenuItems(menu.Items, DirectCast(pressed, RibbonButton))
                AddHandler menu.Closed, Sub(s, a) BeginInvoke(New MethodInvoker(AddressOf menu.Dispose))
                menu.Show(Me, New Point(ib.Bounds.Left, ib.Bounds.Bottom))
            Else
                pressed.PerformClick()
            End If
        End Sub

        ''' <summary>One menu line for each visible drop-down item; a click raises the item's Click.</summary>
        Private Shared Sub AddMenuItems(target As ToolStripItemCollection, button As RibbonButton)
            For Each child As RibbonItem In button.DropDownItems
                If Not child.Visible Then Continue For
                Dim item As RibbonItem = child
                Dim line As New ToolStripMenuItem(item.Text, If(item.SmallImage, item.Image)) With {.Enabled = item.Enabled}
                If Not String.IsNullOrEmpty(item.ToolTip) Then line.ToolTipText = item.ToolTip
                Dim childButton As RibbonButton = TryCast(item, RibbonButton)
                If childButton IsNot Nothing AndAlso childButton.DropDownItems.Count > 0 Then
                    AddMenuItems(line.DropDownItems, childButton)
                    line.DropDownDirection = If(childButton.DropDownArrowDirection = RibbonArrowDirection.Left,
                                                ToolStripDropDownDirection.Left, ToolStripDropDownDirection.Default)
                Else
                    AddHandler line.Click, Sub(s, a) item.PerformClick()
                End If
                target.Add(line)
            Next
        End Sub

    End Class

End Namespace
