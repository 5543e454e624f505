' Stand-in for the tri-state tree view that Frm_PanelSettingOptions_TCAAT declares (unqualified, so
' here in namespace System.Windows.Forms, which the project imports). Every node carries a check box
' drawn as its state image: unchecked, checked or mixed. A click on it, or Space on the selected node,
' checks or unchecks the node with all its descendants; each ancestor then shows checked when all its
' children are, unchecked when none is, else mixed. A node's Checked is True only when it shows checked.
Imports System.Drawing

Namespace System.Windows.Forms

    Public Class TriStateTreeView
        Inherits TreeView

        Private Const Unchecked As Integer = 0
        Private Const Checked As Integer = 1
        Private Const Mixed As Integer = 2

        Private updating As Boolean

        Public Sub New()
            Dim images As New ImageList With {.ImageSize = New Size(16, 16), .ColorDepth = ColorDepth.Depth32Bit}
            For Each state As Integer In {Unchecked, Checked, Mixed}
                Dim bmp As New Bitmap(16, 16)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.Transparent)
                    Dim box As New Rectangle(1, 1, 13, 13)
                    Select Case state
                        Case Unchecked : ControlPaint.DrawCheckBox(g, box, ButtonState.Normal Or ButtonState.Flat)
                        Case Checked : ControlPaint.DrawCheckBox(g, box, ButtonState.Checked Or ButtonState.Flat)
                        Case Mixed : ControlPaint.DrawMixedCheckBox(g, box, ButtonState.Checked Or ButtonState.Flat)
                    End Select
                End Using
                images.Images.Add(bmp)
            Next
            StateImageList = images
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso StateImageList IsNot Nothing Then StateImageList.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>A new node starts unchecked, or as its Checked says.</summary>
        Protected Overrides Sub OnBeforeExpand(e As TreeViewCancelEventArgs)
            SetUnsetStates(e.Node.Nodes)
            MyBase.OnBeforeExpand(e)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            SetUnsetStates(Nodes)
            MyBase.OnPaint(e)
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            SetUnsetStates(Nodes)
        End Sub

        Protected Overrides Sub OnNodeMouseClick(e As TreeNodeMouseClickEventArgs)
            MyBase.OnNodeMouseClick(e)
            If e.Button = MouseButtons.Left AndAlso OnStateImage(e.Node, e.Location) Then Toggle(e.Node)
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Space AndAlso SelectedNode IsNot Nothing Then
                Toggle(SelectedNode)
                e.Handled = True
            End If
        End Sub

        ''' <summary>Keeps the shown state when code sets a node's Checked.</summary>
        Protected Overrides Sub OnAfterCheck(e As TreeViewEventArgs)
            MyBase.OnAfterCheck(e)
            If updating Then Return
            SetState(e.Node, If(e.Node.Checked, Checked, Unchecked))
        End Sub

        Private Function OnStateImage(node As TreeNode, location As Point) As Boolean
            Dim info As TreeViewHitTestInfo = HitTest(location)
            If info IsNot Nothing AndAlso info.Node Is node AndAlso info.Location = TreeViewHitTestLocations.StateImage Then Return True
            ' The state image sits just left of the node's image and text.
            Dim right As Integer = node.Bounds.Left - If(ImageList IsNot Nothing, ImageList.ImageSize.Width + 3, 0)
            Return location.X >= right - 18 AndAlso location.X < right AndAlso location.Y >= node.Bounds.Top AndAlso location.Y < node.Bounds.Bottom
        End Function

        Private Sub Toggle(node As TreeNode)
            SetState(node, If(node.StateImageIndex = Checked, Unchecked, Checked))
        End Sub

        Private Sub SetState(node As TreeNode, state As Integer)
            updating = True
            Try
                SetBranch(node, state)
                Dim parent As TreeNode = node.Parent
                While parent IsNot Nothing
                    Dim anyChecked, anyUnchecked As Boolean
                    For Each child As TreeNode In parent.Nodes
                        If child.StateImageIndex <> Unchecked Then anyChecked = True
                        If child.StateImageIndex <> Checked Then anyUnchecked = True
                    Next
                    SetOne(parent, If(anyChecked AndAlso anyUnchecked, Mixed, If(anyChecked, Checked, Unchecked)))
                    parent = parent.Parent
                End While
            Finally
                updating = False
            End Try
        End Sub

        Private Sub SetBranch(node As TreeNode, state As Integer)
            SetOne(node, state)
            For Each child As TreeNode In node.Nodes
                SetBranch(child, state)
            Next
        End Sub

        Private Shared Sub SetOne(node As TreeNode, state As Integer)
            If node.StateImageIndex <> state Then node.StateImageIndex = state
            If node.Checked <> (state = Checked) Then node.Checked = (state = Checked)
        End Sub

        Private Sub SetUnsetStates(list As TreeNodeCollection)
            For Each node As TreeNode In list
                If node.StateImageIndex < 0 Then
                    updating = True
                    node.StateImageIndex = If(node.Checked, Checked, Unchecked)
                    updating = False
                End If
                If node.IsExpanded Then SetUnsetStates(node.Nodes)
            Next
        End Sub

    End Class

End Namespace
