' Stand-in for the GridViewExtensions filter extender that FrmNavigate and
' Frm_Search_and_Run_eCAAT_BI_TS attach to their result grids. Attached through DataGridView, it puts a
' filter box under every visible column header; what is typed there filters the grid's rows (a cell
' matches when its text contains the typed text, case aside). The column filters are joined by
' Operator (And / Or) into a row filter on the grid's DataView (DataTable, DataView, DataSet or
' BindingSource source) or, for an unbound grid, hide the rows that do not match. FilterText is that
' expression; FilterTextVisible shows it in a line at the grid's foot; ClearFilters empties the boxes.
' The filter factory makes the filter of each column from DefaultGridFilterType (TextGridFilter); its
' other settings are kept as set (every caller sets them off).
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace GridViewExtensions

    Public Enum LogicalOperators
        [And]
        [Or]
    End Enum

    Public Class DataGridFilterExtender
        Inherits Component
        Implements ISupportInitialize

        Private grid As DataGridView
        Private ReadOnly filters As New Dictionary(Of String, GridFilters.GridFilter)(StringComparer.OrdinalIgnoreCase)
        Private _factory As New GridFilterFactories.DefaultGridFilterFactory()
        Private _operator As LogicalOperators = LogicalOperators.And
        Private _filterTextVisible As Boolean = True
        Private manualFilter As String = ""
        Private baseFilter As String = ""
        Private appliedFilter As String
        Private filteredView As DataView
        Private filteredBinding As BindingSource
        Private filterLabel As Label
        Private savedHeaderHeight As Integer
        Private savedHeaderSizeMode As DataGridViewColumnHeadersHeightSizeMode
        Private boxHeight As Integer
        Private initializing, applying As Boolean

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        ''' <summary>The grid filtered; Nothing takes the boxes away and gives back the grid's rows.</summary>
        Public Property DataGridView As DataGridView
            Get
                Return grid
            End Get
            Set(value As DataGridView)
                If value Is grid Then
                    If grid IsNot Nothing AndAlso Not initializing Then SyncFilters()
                    Return
                End If
                Detach()
                grid = value
                If grid IsNot Nothing AndAlso Not initializing Then Attach()
            End Set
        End Property

        Public Property FilterFactory As GridFilterFactories.DefaultGridFilterFactory
            Get
                Return _factory
            End Get
            Set(value As GridFilterFactories.DefaultGridFilterFactory)
                _factory = If(value, New GridFilterFactories.DefaultGridFilterFactory())
            End Set
        End Property

        ''' <summary>How the column filters are joined.</summary>
        Public Property [Operator] As LogicalOperators
            Get
                Return _operator
            End Get
            Set(value As LogicalOperators)
                _operator = value
                ApplyFilters()
            End Set
        End Property

        ''' <summary>
        ''' The filter expression in force. Setting it empties the boxes and filters by the text given
        ''' (a DataView row-filter expression); an empty text filters nothing.
        ''' </summary>
        Public Property FilterText As String
            Get
                Return CurrentExpression()
            End Get
            Set(value As String)
                For Each f As GridFilters.GridFilter In filters.Values
                    f.Clear()
                Next
                manualFilter = If(value, "")
                ApplyFilters()
            End Set
        End Property

        Public Property FilterTextVisible As Boolean
            Get
                Return _filterTextVisible
            End Get
            Set(value As Boolean)
                _filterTextVisible = value
                ShowFilterText()
            End Set
        End Property

        Public Sub ClearFilters()
            FilterText = ""
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            initializing = False
            If grid IsNot Nothing AndAlso filterLabel Is Nothing Then Attach()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Detach()
            MyBase.Dispose(disposing)
        End Sub

        ' ---- attaching ----

        Private Sub Attach()
            savedHeaderHeight = grid.ColumnHeadersHeight
            savedHeaderSizeMode = grid.ColumnHeadersHeightSizeMode
            filterLabel = New Label With {.AutoSize = True, .BackColor = SystemColors.Info, .ForeColor = SystemColors.InfoText, .Visible = False}
            grid.Controls.Add(filterLabel)
            AddHandler grid.ColumnWidthChanged, AddressOf GridLayoutChanged
            AddHandler grid.ColumnDisplayIndexChanged, AddressOf GridLayoutChanged
            AddHandler grid.ColumnStateChanged, AddressOf GridLayoutChanged
            AddHandler grid.ColumnAdded, AddressOf GridColumnsChanged
            AddHandler grid.ColumnRemoved, AddressOf GridColumnsChanged
            AddHandler grid.Scroll, AddressOf GridScrolled
            AddHandler grid.Resize, AddressOf GridResized
            AddHandler grid.DataSourceChanged, AddressOf GridSourceChanged
            AddHandler grid.CellPainting, AddressOf GridCellPainting
            FindView()
            SyncFilters()
        End Sub

        Private Sub Detach()
            If grid Is Nothing Then Return
            RemoveHandler grid.ColumnWidthChanged, AddressOf GridLayoutChanged
            RemoveHandler grid.ColumnDisplayIndexChanged, AddressOf GridLayoutChanged
            RemoveHandler grid.ColumnStateChanged, AddressOf GridLayoutChanged
            RemoveHandler grid.ColumnAdded, AddressOf GridColumnsChanged
            RemoveHandler grid.ColumnRemoved, AddressOf GridColumnsChanged
            RemoveHandler grid.Scroll, AddressOf GridScrolled
            RemoveHandler grid.Resize, AddressOf GridResized
            RemoveHandler grid.DataSourceChanged, AddressOf GridSourceChanged
            RemoveHandler grid.CellPainting, AddressOf GridCellPainting
            Dim hadFilter As Boolean = CurrentExpression().Length > 0
            For Each f As GridFilters.GridFilter In filters.Values
                RemoveFilterControl(f)
            Next
            filters.Clear()
            manualFilter = ""
            If filterLabel IsNot Nothing Then
                grid.Controls.Remove(filterLabel)
                filterLabel.Dispose()
                filterLabel = Nothing
                grid.ColumnHeadersHeight = Math.Max(4, savedHeaderHeight)
                grid.ColumnHeadersHeightSizeMode = savedHeaderSizeMode
            End If
            Dim g As DataGridView = grid
            grid = Nothing
            If hadFilter AndAlso filteredView Is Nothing AndAlso filteredBinding Is Nothing Then
                For Each row As DataGridViewRow In g.Rows
                    If Not row.IsNewRow Then row.Visible = True
                Next
            ElseIf hadFilter Then
                SetRowFilter(baseFilter)
            End If
            filteredView = Nothing
            filteredBinding = Nothing
            appliedFilter = Nothing
        End Sub

        ''' <summary>Finds what the grid's rows come from, and the row filter already on it.</summary>
        Private Sub FindView()
            filteredView = Nothing
            filteredBinding = Nothing
            Dim source As Object = grid.DataSource
            Dim binding As BindingSource = TryCast(source, BindingSource)
            If binding IsNot Nothing AndAlso binding.SupportsFiltering Then
                filteredBinding = binding
                If appliedFilter Is Nothing OrElse If(binding.Filter, "") <> appliedFilter Then baseFilter = If(binding.Filter, "")
                Return
            End If
            If TypeOf source Is DataView Then
                filteredView = DirectCast(source, DataView)
            ElseIf TypeOf source Is DataTable Then
                filteredView = DirectCast(source, DataTable).DefaultView
            ElseIf TypeOf source Is DataSet AndAlso Not String.IsNullOrEmpty(grid.DataMember) AndAlso
                   DirectCast(source, DataSet).Tables.Contains(grid.DataMember) Then
                filteredView = DirectCast(source, DataSet).Tables(grid.DataMember).DefaultView
            End If
            Dim present As String = If(filteredView IsNot Nothing, If(filteredView.RowFilter, ""), "")
            ' A view still carrying this extender's own filter keeps the filter found before it.
            If appliedFilter Is Nothing OrElse present <> appliedFilter Then baseFilter = present
        End Sub

        Private Sub GridSourceChanged(sender As Object, e As EventArgs)
            FindView()
            SyncFilters()
            If CurrentExpression().Length > 0 Then ApplyFilters()
        End Sub

        Private Sub GridColumnsChanged(sender As Object, e As DataGridViewColumnEventArgs)
            SyncFilters()
        End Sub

        Private Sub GridLayoutChanged(sender As Object, e As EventArgs)
            PlaceFilters()
        End Sub

        Private Sub GridScrolled(sender As Object, e As ScrollEventArgs)
            PlaceFilters()
        End Sub

        Private Sub GridResized(sender As Object, e As EventArgs)
            PlaceFilters()
            ShowFilterText()
        End Sub

        ''' <summary>One filter for each column: kept by column name, made for new columns.</summary>
        Private Sub SyncFilters()
            If grid Is Nothing OrElse filterLabel Is Nothing Then Return
            Dim names As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Dim lostText As Boolean = False
            For Each column As DataGridViewColumn In grid.Columns
                names.Add(column.Name)
                If Not filters.ContainsKey(column.Name) Then
                    Dim f As GridFilters.GridFilter = _factory.CreateGridFilter(column)
                    f.Column = column
                    AddHandler f.Changed, AddressOf FilterChanged
                    filters(column.Name) = f
                    grid.Controls.Add(f.FilterControl)
                Else
                    filters(column.Name).Column = column
                End If
            Next
            For Each name As String In New List(Of String)(filters.Keys)
                If Not names.Contains(name) Then
                    lostText = lostText OrElse filters(name).HasFilter
                    RemoveFilterControl(filters(name))
                    filters.Remove(name)
                End If
            Next
            boxHeight = 0
            For Each f As GridFilters.GridFilter In filters.Values
                boxHeight = Math.Max(boxHeight, f.FilterControl.PreferredSize.Height)
            Next
            If boxHeight > 0 Then
                grid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                grid.ColumnHeadersHeight = Math.Max(savedHeaderHeight, grid.Font.Height + 8) + boxHeight + 2
            End If
            PlaceFilters()
            If lostText Then ApplyFilters()
            ShowFilterText()
        End Sub

        ''' <summary>Header captions go above the filter boxes.</summary>
        Private Sub GridCellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs)
            If e.RowIndex <> -1 OrElse e.ColumnIndex < 0 OrElse boxHeight = 0 Then Return
            e.PaintBackground(e.ClipBounds, False)
            Dim caption As New Rectangle(e.CellBounds.Left + 2, e.CellBounds.Top + 1, e.CellBounds.Width - 4, e.CellBounds.Height - boxHeight - 4)
            TextRenderer.DrawText(e.Graphics, Convert.ToString(e.FormattedValue), e.CellStyle.Font, caption, e.CellStyle.ForeColor,
                                  TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine)
            e.Handled = True
        End Sub

        Private Sub RemoveFilterControl(f As GridFilters.GridFilter)
            RemoveHandler f.Changed, AddressOf FilterChanged
            If grid IsNot Nothing Then grid.Controls.Remove(f.FilterControl)
            f.FilterControl.Dispose()
        End Sub

        ''' <summary>Puts each box in the lower part of its column's header cell.</summary>
        Private Sub PlaceFilters()
            If grid Is Nothing OrElse Not grid.ColumnHeadersVisible Then
                For Each f As GridFilters.GridFilter In filters.Values
                    f.FilterControl.Visible = False
                Next
                Return
            End If
            For Each f As GridFilters.GridFilter In filters.Values
                Dim column As DataGridViewColumn = f.Column
                Dim cell As Rectangle = Rectangle.Empty
                If column IsNot Nothing AndAlso column.Visible AndAlso column.DataGridView Is grid Then
                    cell = grid.GetCellDisplayRectangle(column.Index, -1, True)
                End If
                If cell.Width < 8 Then
                    f.FilterControl.Visible = False
                Else
                    Dim h As Integer = f.FilterControl.PreferredSize.Height
                    f.FilterControl.SetBounds(cell.Left + 1, cell.Bottom - h - 2, cell.Width - 3, h)
                    f.FilterControl.Visible = True
                    f.FilterControl.BringToFront()
                End If
            Next
        End Sub

        ' ---- filtering ----

        Private Sub FilterChanged(sender As Object, e As EventArgs)
            manualFilter = ""
            ApplyFilters()
        End Sub

        Private Function CurrentExpression() As String
            If manualFilter.Length > 0 Then Return manualFilter
            Dim parts As New List(Of String)
            For Each f As GridFilters.GridFilter In filters.Values
                If Not f.HasFilter Then Continue For
                Dim column As DataGridViewColumn = f.Column
                If column Is Nothing OrElse String.IsNullOrEmpty(column.DataPropertyName) Then Continue For
                parts.Add(f.GetFilter("[" & column.DataPropertyName.Replace("\", "\\").Replace("]", "\]") & "]"))
            Next
            Return String.Join(If(_operator = LogicalOperators.And, " AND ", " OR "), parts.ConvertAll(Function(p) "(" & p & ")"))
        End Function

        Private Sub ApplyFilters()
            If grid Is Nothing OrElse applying Then
                ShowFilterText()
                Return
            End If
            applying = True
            Try
                Dim expression As String = CurrentExpression()
                If filteredView IsNot Nothing OrElse filteredBinding IsNot Nothing Then
                    Dim full As String = expression
                    If baseFilter.Length > 0 AndAlso expression.Length > 0 Then
                        full = "(" & baseFilter & ") AND (" & expression & ")"
                    ElseIf expression.Length = 0 Then
                        full = baseFilter
                    End If
                    Try
                        SetRowFilter(full)
                    Catch ex As Exception
                        ' An expression that cannot be read or evaluated filters nothing.
                        SetRowFilter(baseFilter)
                    End Try
                Else
                    Try
                        HideUnmatchedRows()
                    Catch ex As InvalidOperationException
                        ' A row the grid cannot hide just now stays shown.
                    End Try
                End If
            Finally
                applying = False
            End Try
            ShowFilterText()
        End Sub

        Private Sub SetRowFilter(expression As String)
            appliedFilter = expression
            If filteredBinding IsNot Nothing Then
                filteredBinding.Filter = If(expression.Length = 0, Nothing, expression)
            ElseIf filteredView IsNot Nothing Then
                filteredView.RowFilter = expression
            End If
        End Sub

        ''' <summary>For a grid without a data source: each row is shown when it passes the filters.</summary>
        Private Sub HideUnmatchedRows()
            Dim active As New List(Of GridFilters.GridFilter)
            For Each f As GridFilters.GridFilter In filters.Values
                If f.HasFilter AndAlso f.Column IsNot Nothing Then active.Add(f)
            Next
            grid.CurrentCell = Nothing
            For Each row As DataGridViewRow In grid.Rows
                If row.IsNewRow Then Continue For
                Dim show As Boolean = True
                If active.Count > 0 Then
                    show = (_operator = LogicalOperators.And)
                    For Each f As GridFilters.GridFilter In active
                        Dim match As Boolean = f.Matches(row.Cells(f.Column.Index).FormattedValue)
                        If _operator = LogicalOperators.And Then show = show AndAlso match Else show = show OrElse match
                    Next
                End If
                row.Visible = show
            Next
        End Sub

        Private Sub ShowFilterText()
            If grid Is Nothing OrElse filterLabel Is Nothing Then Return
            Dim expression As String = CurrentExpression()
            filterLabel.Text = expression
            filterLabel.Visible = _filterTextVisible AndAlso expression.Length > 0
            If filterLabel.Visible Then
                filterLabel.Location = New Point(2, Math.Max(0, grid.ClientSize.Height - filterLabel.PreferredHeight - 2))
                filterLabel.BringToFront()
            End If
        End Sub

    End Class

End Namespace

Namespace GridViewExtensions.GridFilterFactories

    ''' <summary>Makes the filter of each column.</summary>
    Public Class DefaultGridFilterFactory

        Private _defaultGridFilterType As Type = GetType(GridFilters.TextGridFilter)

        Public Property CreateDistinctGridFilters As Boolean
        Public Property DefaultShowDateInBetweenOperator As Boolean
        Public Property DefaultShowNumericInBetweenOperator As Boolean
        Public Property HandleEnumerationTypes As Boolean
        Public Property MaximumDistinctValues As Integer = 20

        ''' <summary>The filter type made for every column; it must derive from GridFilter.</summary>
        Public Property DefaultGridFilterType As Type
            Get
                Return _defaultGridFilterType
            End Get
            Set(value As Type)
                If value IsNot Nothing AndAlso Not GetType(GridFilters.GridFilter).IsAssignableFrom(value) Then
                    Throw New ArgumentException("The filter type must derive from GridFilter.", NameOf(value))
                End If
                _defaultGridFilterType = If(value, GetType(GridFilters.TextGridFilter))
            End Set
        End Property

        ''' <summary>
        ''' The column argument is ignored, so every column gets a filter of DefaultGridFilterType
        ''' (TextGridFilter unless set otherwise), and this factory never reads
        ''' CreateDistinctGridFilters, HandleEnumerationTypes, MaximumDistinctValues or the
        ''' in-between settings; the library's factory instead chooses each column's filter from the
        ''' column's data type and those settings.
        ''' </summary>
        Friend Function CreateGridFilter(column As DataGridViewColumn) As GridFilters.GridFilter
            Return DirectCast(Activator.CreateInstance(_defaultGridFilterType), GridFilters.GridFilter)
        End Function

    End Class

End Namespace

Namespace GridViewExtensions.GridFilters

    ''' <summary>The filter of one column: its input control and the condition it stands for.</summary>
    Public MustInherit Class GridFilter

        Friend Column As DataGridViewColumn

        Friend Event Changed As EventHandler

        Friend MustOverride ReadOnly Property FilterControl As Control
        Friend MustOverride ReadOnly Property HasFilter As Boolean
        ''' <summary>The condition as a row-filter expression on the given column reference.</summary>
        Friend MustOverride Function GetFilter(columnReference As String) As String
        ''' <summary>Whether a cell's shown value passes, for grids without a data source.</summary>
        Friend MustOverride Function Matches(value As Object) As Boolean
        Friend MustOverride Sub Clear()

        Protected Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

    End Class

    ''' <summary>A text box: the rows whose value contains the typed text.</summary>
    Public Class TextGridFilter
        Inherits GridFilter

        Private ReadOnly box As New TextBox()
        Private clearing As Boolean

        Public Sub New()
            AddHandler box.TextChanged, Sub(s, e) If Not clearing Then OnChanged()
        End Sub

        Friend Overrides ReadOnly Property FilterControl As Control
            Get
                Return box
            End Get
        End Property

        Friend Overrides ReadOnly Property HasFilter As Boolean
            Get
                Return box.Text.Length > 0
            End Get
        End Property

        Friend Overrides Function GetFilter(columnReference As String) As String
            Dim pattern As New System.Text.StringBuilder()
            For Each c As Char In box.Text
                Select Case c
                    Case "*"c, "%"c, "["c, "]"c
                        pattern.Append("[").Append(c).Append("]")
                    Case "'"c
                        pattern.Append("''")
                    Case Else
                        pattern.Append(c)
                End Select
            Next
            Return "Convert(" & columnReference & ", 'System.String') LIKE '%" & pattern.ToString() & "%'"
        End Function

        Friend Overrides Function Matches(value As Object) As Boolean
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return False
            Return value.ToString().IndexOf(box.Text, StringComparison.CurrentCultureIgnoreCase) >= 0
        End Function

        Friend Overrides Sub Clear()
            clearing = True
            box.Text = ""
            clearing = False
        End Sub

    End Class

End Namespace
