' Prints a DataGridView across pages, drawing one page per call to DrawDataGridView onto the given
' Graphics. CurrentRow and PageNumber carry the position from one call to the next. The return
' value is True while rows remain unprinted. After the last page both counters reset, so the same
' instance can print again.
Imports System.Drawing.Printing

''' <summary>
''' Prints a DataGridView page by page: an optional title, the column headers and the rows,
''' with the columns scaled to the page width.
''' </summary>
Public Class Report_DataGridViewPrinter
    Private ReadOnly TheDataGridView As DataGridView
    Private ReadOnly ThePrintDocument As PrintDocument
    Private ReadOnly IsCenterOnPage As Boolean
    Private ReadOnly IsWithTitle As Boolean
    Private ReadOnly TheTitleText As String
    Private ReadOnly TheTitleFont As Font
    Private ReadOnly TheTitleColor As Color
    Private ReadOnly IsWithPaging As Boolean
    ''' <summary>
    ''' Index of the next grid row to print, kept between page calls.
    ''' </summary>
    Private CurrentRow As Integer
    Private PageNumber As Integer

    Public Sub New(ByVal aDataGridView As DataGridView, ByVal aPrintDocument As PrintDocument, ByVal CenterOnPage As Boolean, ByVal WithTitle As Boolean, ByVal aTitleText As String, ByVal aTitleFont As Font, ByVal aTitleColor As Color, ByVal WithPaging As Boolean)
        TheDataGridView = aDataGridView
        ThePrintDocument = aPrintDocument
        IsCenterOnPage = CenterOnPage
        IsWithTitle = WithTitle
        TheTitleText = aTitleText
        TheTitleFont = aTitleFont
        TheTitleColor = aTitleColor
        IsWithPaging = WithPaging
    End Sub

    ''' <summary>
    ''' Draws the next page; returns True while rows are left for another page.
    ''' </summary>
    Public Function DrawDataGridView(ByVal g As Graphics) As Boolean
        Dim bounds As Rectangle = ThePrintDocument.DefaultPageSettings.Bounds
        Dim margins As Margins = ThePrintDocument.DefaultPageSettings.Margins
        Dim left As Single = margins.Left
        Dim top As Single = margins.Top
        ' The usable area is the page bounds minus the margins: a width of 850 with margins of 100
        ' on each side leaves 650.
        Dim width As Single = bounds.Width - margins.Left - margins.Right
        Dim bottom As Single = bounds.Height - margins.Bottom
        Dim columns = TheDataGridView.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList()
        ' The floor of 1 avoids dividing by zero when no column is visible.
        Dim totalWidth As Single = Math.Max(1, columns.Sum(Function(c) c.Width))
        ' Columns only shrink, never widen: 1300 px of columns on a 650 px page gives a scale of
        ' 0.5, while 400 px keeps a scale of 1.
        Dim scale As Single = Math.Min(1.0F, width / totalWidth)
        ' Centres the scaled table: 650 minus 400 leaves 250, so left moves right by 125.
        If IsCenterOnPage Then left += (width - totalWidth * scale) / 2
        Dim font As Font = TheDataGridView.Font
        Dim rowHeight As Single = font.GetHeight(g) + 4
        PageNumber += 1
        If IsWithTitle Then
            g.DrawString(TheTitleText, TheTitleFont, New SolidBrush(TheTitleColor), left, top)
            top += TheTitleFont.GetHeight(g) + 6
        End If
        Dim x As Single = left
        For Each column In columns
            Dim cell As New RectangleF(x, top, column.Width * scale, rowHeight)
            g.FillRectangle(Brushes.LightGray, cell)
            g.DrawRectangle(Pens.Black, cell.X, cell.Y, cell.Width, cell.Height)
            g.DrawString(column.HeaderText, font, Brushes.Black, cell)
            x += cell.Width
        Next
        ' The header row is drawn again at the top of every page.
        top += rowHeight
        ' Stops before a row that would pass the bottom margin; that row starts the next page.
        While CurrentRow < TheDataGridView.Rows.Count AndAlso top + rowHeight <= bottom
            Dim row As DataGridViewRow = TheDataGridView.Rows(CurrentRow)
            ' The new-row placeholder takes no space, but CurrentRow still moves past it.
            If Not row.IsNewRow Then
                x = left
                For Each column In columns
                    Dim cell As New RectangleF(x, top, column.Width * scale, rowHeight)
                    g.DrawRectangle(Pens.Black, cell.X, cell.Y, cell.Width, cell.Height)
                    g.DrawString(Convert.ToString(row.Cells(column.Index).FormattedValue), font, Brushes.Black, cell)
                    x += cell.Width
                Next
                top += rowHeight
            End If
            CurrentRow += 1
        End While
        If IsWithPaging Then
            ' The page label sits just below the bottom margin, in the margin area.
            g.DrawString("Page " & PageNumber, font, Brushes.Black, left, bottom + 2)
        End If
        If CurrentRow < TheDataGridView.Rows.Count Then Return True
        ' Reset so a later print run starts at row 0 and page 1.
        CurrentRow = 0
        PageNumber = 0
        Return False
    End Function
End Class
