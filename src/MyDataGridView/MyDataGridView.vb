' Extends DataGridView as a read-only, double-buffered, virtual-mode grid. On every paint it hides
' any column named sc_no, and it draws a right-aligned 1-based row number in each row header.
Imports System.Drawing
Imports System.Text
Imports System.Windows.Forms

Namespace MyDataGridView
Public Class MyDataGridView
    Inherits DataGridView
    Private RowStyle As DataGridViewCellStyle = New DataGridViewCellStyle
    Public Sub New()

        MyBase.DoubleBuffered = True ' Prevents flickering during scrolling
        Me.AutoGenerateColumns = True
        Me.VirtualMode = True
        Me.ReadOnly = True
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)

        ' This runs after each repaint, so a column added later is hidden on the next paint. The
        ' name test ignores case, so "SC_No" is hidden too.
        For Each column As DataGridViewColumn In Columns
            Dim firstArg = LCase(column.Name)
            If LCase(column.Name) = "sc_no" Then
                column.Visible = False
            End If
        Next
    End Sub


    Protected Overrides Sub OnRowPostPaint(e As DataGridViewRowPostPaintEventArgs)
        MyBase.OnRowPostPaint(e)

        ' Numbers are left-padded to the digit count of RowCount: with 250 rows, row index 6
        ' prints as "  7".
        Dim digits As Integer = Me.RowCount.ToString().Length
        Dim rowNumber As New StringBuilder(digits)
        rowNumber.Append(e.RowIndex + 1)
        While rowNumber.Length < digits
            rowNumber.Insert(0, " ")
        End While
        Dim defaultFont As New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Point)


        Dim drawSize As SizeF = e.Graphics.MeasureString(rowNumber.ToString(), defaultFont)
        defaultFont.Dispose()
        ' The header only ever widens, to the measured text plus 30, so it fits the widest number
        ' drawn so far.
        If Me.RowHeadersWidth < CInt(drawSize.Width + 30) Then
            Me.RowHeadersWidth = drawSize.Width + 30
        End If

        ' The text is measured in Arial 8 but drawn in the grid's own Font, and vertical centering
        ' uses the Arial height.
        e.Graphics.DrawString(rowNumber.ToString(), Me.Font, SystemBrushes.ControlText, e.RowBounds.Location.X + 15, e.RowBounds.Location.Y + ((e.RowBounds.Height - drawSize.Height) / 2))

    End Sub

    ''' <summary>
    ''' Once the user scrolls, column auto-sizing is switched off, so widths stay fixed from then
    ''' on.
    ''' </summary>
    Private Sub MyDataGridView_Scroll(sender As Object, e As ScrollEventArgs) Handles Me.Scroll
        Me.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
    End Sub
End Class
End Namespace
