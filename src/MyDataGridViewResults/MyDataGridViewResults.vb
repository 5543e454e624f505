' Extends DataGridView with the same padded row-header numbering as MyDataGridView and with header
' renaming at paint time. Columns named sc_no are hidden, and names containing comparison tokens
' such as _Is_More_Than_ get headers showing the symbol. When AutoFilter is on, removing a column
' also removes the child filter control keyed to it, chosen by cell type.
Imports System.Drawing
Imports System.Text
Imports System.Windows.Forms
Namespace MyDataGridViewResults
Public Class MyDataGridViewResults
    Inherits DataGridView
    Private _TextBoxFont As Font = Font
    Private _TextBoxHeight As Integer = 0
    Private _ColumnHeaderHeight As Integer = 0
    ''' <summary>
    ''' Setting this to False leaves filter controls in place when their column is removed.
    ''' </summary>
    Public Property AutoFilter As Boolean = True
    Protected Overrides Sub OnScroll(e As ScrollEventArgs)
        MyBase.OnScroll(e)


        If (e.ScrollOrientation = ScrollOrientation.HorizontalScroll) Then

        End If
    End Sub
    Protected Overrides Sub OnColumnRemoved(e As DataGridViewColumnEventArgs)
        MyBase.OnColumnRemoved(e)

        If AutoFilter = True Then
            ' Keys are a prefix plus the column name. Removing text column "Price" removes
            ' "txtFilterPrice", and removing checkbox column "Paid" removes "chFilterPaid". Other
            ' cell types remove nothing.
            Select Case e.Column.CellType.Name
                Case "DataGridViewTextBoxCell", "DataGridViewComboBoxCell"
                    MyBase.Controls.RemoveByKey("txtFilter" & e.Column.Name)
                Case "DataGridViewLinkCell"
                    MyBase.Controls.RemoveByKey("txtFilter" & e.Column.Name)
                Case "DataGridViewCheckBoxCell"
                    MyBase.Controls.RemoveByKey("chFilter" & e.Column.Name)
                Case Else

            End Select
        End If

    End Sub
    Protected Overrides Sub OnRowPostPaint(e As DataGridViewRowPostPaintEventArgs)
        MyBase.OnRowPostPaint(e)

        Dim digits As Integer = Me.RowCount.ToString().Length
        Dim rowNumber As New StringBuilder(digits)
        rowNumber.Append(e.RowIndex + 1)
        While rowNumber.Length < digits
            rowNumber.Insert(0, " ")
        End While


        ' Unlike MyDataGridView, this measures with the grid's Font and pads by 20, so measuring
        ' and drawing use the same font.
        Dim drawSize As SizeF = e.Graphics.MeasureString(rowNumber.ToString(), Font)
        If Me.RowHeadersWidth < CInt(drawSize.Width + 20) Then
            Me.RowHeadersWidth = drawSize.Width + 20
        End If

        e.Graphics.DrawString(rowNumber.ToString(), Me.Font, SystemBrushes.ControlText, e.RowBounds.Location.X + 15, e.RowBounds.Location.Y + ((e.RowBounds.Height - drawSize.Height) / 2))

    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        For Each column As DataGridViewColumn In Columns
            Dim firstArg = LCase(column.Name)
            ' The hidden sc_no column keeps its name as its tooltip.
            If LCase(column.Name) = "sc_no" Then
                column.Visible = False
                column.ToolTipText = column.Name
            ElseIf column.Name.Contains("_Is_More_Than_") Then
                column.HeaderText = column.Name.Replace("_Is_More_Than_", " > ")
            ElseIf column.Name.Contains("_Is_MoreOrEQ_Than_") Then
                column.HeaderText = column.Name.Replace("_Is_MoreOrEQ_Than_", " >= ")
            ElseIf column.Name.Contains("_Is_Less_Than_") Then
                column.HeaderText = column.Name.Replace("_Is_Less_Than_", " < ")
            ElseIf column.Name.Contains("_Is_LessOrEq_Than_") Then
                column.HeaderText = column.Name.Replace("_Is_LessOrEq_Than_", " <= ")
            End If
        Next
    End Sub
End Class
End Namespace
