' Stand-in for Excel's window: the add-in's ribbon tabs (visible groups, buttons, menus as drop-downs),
' the active workbook's sheets as tabs with their cells in a grid, and the cell context menu holding
' what the add-in put on CommandBars("Cell"). A click raises the control's Click, then all is redrawn.
Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.Office.Tools.Ribbon
Imports Excel = Microsoft.Office.Interop.Excel
Imports Core = Microsoft.Office.Core

Namespace ExcelHost

    Public Class HostForm
        Inherits Form

        Private ReadOnly app As Excel.Application
        Private ReadOnly ribbons As RibbonBase()
        Private ReadOnly ribbonTabs As New TabControl With {.Dock = DockStyle.Top, .Height = 150}
        Private ReadOnly sheetTabs As New TabControl With {.Dock = DockStyle.Fill, .Alignment = TabAlignment.Bottom}
        Private ReadOnly status As New StatusStrip()
        Private ReadOnly statusText As New ToolStripStatusLabel()
        Private refreshing As Boolean

        Public Sub New(app As Excel.Application, ribbons As RibbonBase())
            Me.app = app
            Me.ribbons = If(ribbons, New RibbonBase() {})
            Text = "Excel"
            Size = New Size(1200, 800)
            status.Items.Add(statusText)
            Controls.Add(sheetTabs)
            Controls.Add(ribbonTabs)
            Controls.Add(status)
            AddHandler sheetTabs.SelectedIndexChanged, AddressOf SheetTabChanged
            RefreshAll()
        End Sub

        ''' <summary>Redraws the ribbon (visibility may have changed) and the active workbook.</summary>
        Public Sub RefreshAll()
            refreshing = True
            Try
                BuildRibbon()
                BuildSheets()
            Finally
                refreshing = False
            End Try
        End Sub

#Region "Ribbon"
        ''' <summary>
        ''' Only the tabs of the add-in's own ribbons are drawn; Excel also shows its built-in tabs
        ''' beside them.
        ''' </summary>
        Private Sub BuildRibbon()
            Dim selected = ribbonTabs.SelectedIndex
            ribbonTabs.TabPages.Clear()
            For Each rb In ribbons
                For Each rtab In rb.Tabs
                    If Not rtab.Visible Then Continue For
                    Dim page As New TabPage(rtab.Label)
                    Dim flow As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True, .WrapContents = False}
                    For Each grp In rtab.Groups
                        If Not grp.Visible Then Continue For
                        Dim box As New GroupBox With {.Text = grp.Label, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink}
                        Dim inner As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .FlowDirection = FlowDirection.TopDown, .WrapContents = True, .MaximumSize = New Size(0, 95)}
                        For Each ctl In grp.Items
                            Dim c = MakeControl(ctl)
                            If c IsNot Nothing Then inner.Controls.Add(c)
                        Next
                        box.Controls.Add(inner)
                        flow.Controls.Add(box)
                    Next
                    page.Controls.Add(flow)
                    ribbonTabs.TabPages.Add(page)
                Next
            Next
            If selected >= 0 AndAlso selected < ribbonTabs.TabCount Then ribbonTabs.SelectedIndex = selected
        End Sub

        Private Function MakeControl(ctl As RibbonControl) As Control
            If Not ctl.Visible Then Return Nothing
            If TypeOf ctl Is Microsoft.Office.Tools.Ribbon.RibbonButton Then
                Dim b As New Button With {.Text = ctl.Label, .AutoSize = True, .Enabled = ctl.Enabled, .Tag = ctl}
                AddHandler b.Click, Sub() Run(Sub() CType(ctl, Microsoft.Office.Tools.Ribbon.RibbonButton).PerformClick(), ctl.Label)
                Return b
            End If
            If TypeOf ctl Is RibbonMenu Then
                Dim m = CType(ctl, RibbonMenu)
                Dim b As New Button With {.Text = m.Label & " " & ChrW(&H25BE), .AutoSize = True, .Enabled = m.Enabled, .Tag = m}
                AddHandler b.Click, Sub()
                                        Dim strip As New ContextMenuStrip()
                                        AddMenuItems(strip.Items, m.Items)
                                        strip.Show(b, New Point(0, b.Height))
                                    End Sub
                Return b
            End If
            If TypeOf ctl Is RibbonComboBox Then
                Dim cb = CType(ctl, RibbonComboBox)
                Dim box As New ComboBox With {.Text = cb.Text, .Enabled = cb.Enabled, .Width = 120}
                For Each it In cb.Items
                    box.Items.Add(it.Label)
                Next
                AddHandler box.TextChanged, Sub()
                                                ' The Office ribbon raises a combo box's TextChanged
                                                ' once the user commits the text, but here it is
                                                ' raised on every keystroke in the box.
                                                If refreshing Then Return
                                                cb.Text = box.Text
                                                Run(Sub() cb.PerformTextChanged(), cb.Label)
                                            End Sub
                Return box
            End If
            ' Any other ribbon control type, such as a check box, toggle button, edit box, gallery
            ' or label, is left out of this window, while Excel draws them all.
            Return Nothing
        End Function

        Private Sub AddMenuItems(target As ToolStripItemCollection, items As IEnumerable(Of RibbonControl))
            For Each ctl In items
                If Not ctl.Visible Then Continue For
                If TypeOf ctl Is RibbonSeparator Then
                    target.Add(New ToolStripSeparator())
                ElseIf TypeOf ctl Is RibbonMenu Then
                    Dim mi As New ToolStripMenuItem(ctl.Label) With {.Enabled = ctl.Enabled}
                    AddMenuItems(mi.DropDownItems, CType(ctl, RibbonMenu).Items)
                    target.Add(mi)
                ElseIf TypeOf ctl Is Microsoft.Office.Tools.Ribbon.RibbonButton Then
                    Dim btn = CType(ctl, Microsoft.Office.Tools.Ribbon.RibbonButton)
                    Dim mi As New ToolStripMenuItem(btn.Label) With {.Enabled = btn.Enabled}
                    AddHandler mi.Click, Sub() Run(Sub() btn.PerformClick(), btn.Label)
                    target.Add(mi)
                End If
            Next
        End Sub

        ''' <summary>Runs a click; an error the add-in lets through is shown in the status bar.</summary>
        Private Sub Run(action As Action, label As String)
            statusText.Text = label
            Try
                action()
            Catch ex As Exception
                statusText.Text = label & ": " & ex.GetType().Name & ": " & ex.Message
            End Try
            RefreshAll()
        End Sub
#End Region

#Region "Sheets"
        Private Sub BuildSheets()
            Dim wb = app.ActiveWorkbook
            sheetTabs.TabPages.Clear()
            If wb Is Nothing Then
                Text = "Excel"
                Return
            End If
            Text = wb.Name & " - Excel"
            Dim active As Object = app.ActiveSheet
            For Each ws As Excel.Worksheet In wb.Worksheets
                Dim page As New TabPage(ws.Name) With {.Tag = ws}
                page.Controls.Add(MakeGrid(ws))
                sheetTabs.TabPages.Add(page)
                If ws Is active Then sheetTabs.SelectedTab = page
            Next
            Dim cell = app.ActiveCell
            If cell IsNot Nothing Then statusText.Text = If(statusText.Text = "", "", statusText.Text & "   ") & ": " & cell.Address(False, False)
        End Sub

        Private Function MakeGrid(ws As Excel.Worksheet) As DataGridView
            Dim used = ws.UsedRange
            Dim lastRow = used.Row + used.Rows.Count - 1
            Dim lastCol = used.Column + used.Columns.Count - 1
            ' The grid is read-only, so cells cannot be typed into as in Excel; values only change
            ' through the add-in.
            Dim grid As New DataGridView With {.Dock = DockStyle.Fill, .VirtualMode = True, .ReadOnly = True, .AllowUserToAddRows = False,
                .AllowUserToDeleteRows = False, .RowHeadersWidth = 60, .SelectionMode = DataGridViewSelectionMode.CellSelect}
            ' At most 500 columns are shown, while an Excel sheet has 16384; a used range wider
            ' than that is cut off in the view.
            For c = 1 To Math.Min(Math.Max(lastCol, 26), 500)
                Dim col As New DataGridViewTextBoxColumn With {.HeaderText = ColumnName(c), .SortMode = DataGridViewColumnSortMode.NotSortable, .Width = 80}
                grid.Columns.Add(col)
            Next
            grid.RowCount = Math.Min(Math.Max(lastRow, 100), 1048576)
            AddHandler grid.CellValueNeeded, Sub(s, e)
                                                  Dim rg = CType(ws.Cells.Item(e.RowIndex + 1, e.ColumnIndex + 1), Excel.Range)
                                                  e.Value = rg.Text
                                              End Sub
            AddHandler grid.RowPostPaint, Sub(s, e)
                                              TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString(), grid.Font, New Point(e.RowBounds.Left + 4, e.RowBounds.Top + 4), Color.DimGray)
                                          End Sub
            AddHandler grid.SelectionChanged, Sub() GridSelectionChanged(ws, grid)
            AddHandler grid.CellMouseDown, Sub(s, e)
                                               If e.Button = MouseButtons.Right AndAlso e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
                                                   grid.CurrentCell = grid(e.ColumnIndex, e.RowIndex)
                                                   ShowCellMenu(grid, grid.PointToClient(Cursor.Position))
                                               End If
                                           End Sub
            Dim ac = app.ActiveCell
            If ws Is app.ActiveSheet AndAlso ac IsNot Nothing AndAlso ac.Row <= grid.RowCount AndAlso ac.Column <= grid.ColumnCount Then
                grid.CurrentCell = grid(ac.Column - 1, ac.Row - 1)
            End If
            Return grid
        End Function

        Private Shared Function ColumnName(c As Integer) As String
            Dim s = ""
            While c > 0
                s = ChrW(65 + (c - 1) Mod 26) & s
                c = (c - 1) \ 26
            End While
            Return s
        End Function

        ''' <summary>Cells picked in the grid become the sheet's selection, as in Excel.</summary>
        Private Sub GridSelectionChanged(ws As Excel.Worksheet, grid As DataGridView)
            If refreshing OrElse grid.SelectedCells.Count = 0 Then Return
            Dim r1 = Integer.MaxValue, c1 = Integer.MaxValue, r2 = 0, c2 = 0
            For Each cell As DataGridViewCell In grid.SelectedCells
                r1 = Math.Min(r1, cell.RowIndex + 1) : r2 = Math.Max(r2, cell.RowIndex + 1)
                c1 = Math.Min(c1, cell.ColumnIndex + 1) : c2 = Math.Max(c2, cell.ColumnIndex + 1)
            Next
            ws.Range(ws.Cells.Item(r1, c1), ws.Cells.Item(r2, c2)).Select()
            statusText.Text = ColumnName(c1) & r1
        End Sub

        Private Sub SheetTabChanged(sender As Object, e As EventArgs)
            If refreshing OrElse sheetTabs.SelectedTab Is Nothing Then Return
            CType(sheetTabs.SelectedTab.Tag, Excel.Worksheet).Activate()
        End Sub

        ''' <summary>The cell context menu: what the add-in added to CommandBars("Cell").</summary>
        Private Sub ShowCellMenu(grid As DataGridView, at As Point)
            Dim strip As New ContextMenuStrip()
            ' The menu holds only the controls on the stub's Cell bar, so Excel's built-in cell
            ' commands such as Cut, Copy and Paste are absent.
            AddBarItems(strip.Items, app.CommandBars("Cell").Controls)
            If strip.Items.Count = 0 Then strip.Items.Add(New ToolStripMenuItem("(no add-in items)") With {.Enabled = False})
            strip.Show(grid, at)
        End Sub

        Private Sub AddBarItems(target As ToolStripItemCollection, controls As Core.CommandBarControls)
            For Each ctl As Core.CommandBarControl In controls
                If Not ctl.Visible Then Continue For
                If ctl.BeginGroup AndAlso target.Count > 0 Then target.Add(New ToolStripSeparator())
                Dim mi As New ToolStripMenuItem(ctl.Caption) With {.Enabled = ctl.Enabled}
                If TypeOf ctl Is Core.CommandBarPopup Then
                    AddBarItems(mi.DropDownItems, ctl.Controls)
                Else
                    AddHandler mi.Click, Sub() Run(Sub() ctl.Execute(), ctl.Caption)
                End If
                target.Add(mi)
            Next
        End Sub
#End Region

    End Class

End Namespace
