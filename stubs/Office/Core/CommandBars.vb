' Stand-in for Office's shared command bars (Microsoft.Office.Core): the "Cell" context menu the
' add-in fills with popups and buttons, plus the few Office.Core enumerations it names.
' No rendering: the host reads Controls and calls CommandBarButton.Execute to raise Click.
Imports System.Collections.Generic
Imports System.Reflection

Namespace Microsoft.Office.Core

    Public Enum MsoControlType
        msoControlButton = 1
        msoControlEdit = 2
        msoControlDropdown = 3
        msoControlComboBox = 4
        msoControlPopup = 10
    End Enum

    Public Enum RibbonControlSize
        RibbonControlSizeRegular = 0
        RibbonControlSizeLarge = 1
    End Enum

    Public Enum MsoAutomationSecurity
        msoAutomationSecurityLow = 1
        msoAutomationSecurityByUI = 2
        msoAutomationSecurityForceDisable = 3
    End Enum

    Public Enum MsoChartElementType
        msoElementChartTitleNone = 0
        msoElementChartTitleCenteredOverlay = 1
        msoElementChartTitleAboveChart = 2
    End Enum

    Public Enum MsoTriState
        msoFalse = 0
        msoTrue = -1
    End Enum

    <DefaultMember("Item")>
    Public Class CommandBars
        Implements IEnumerable
        Private ReadOnly bars As New List(Of CommandBar)

        Default Public ReadOnly Property Item(Index As Object) As CommandBar
            Get
                If TypeOf Index Is String Then
                    For Each b In bars
                        If String.Equals(b.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return b
                    Next
                    ' A name with no bar yet creates and returns a new, empty bar here; Office has
                    ' a fixed set of built-in bars and raises an error for an unknown name.
                    Dim nb As New CommandBar(CStr(Index))
                    bars.Add(nb)
                    Return nb
                End If
                Return bars(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return bars.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return bars.GetEnumerator()
        End Function
    End Class

    Public Class CommandBar
        Public Sub New(name As String)
            Me.Name = name
            Controls = New CommandBarControls(Nothing)
        End Sub
        Public Property Name As String
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean = True
        Public ReadOnly Property Controls As CommandBarControls

        ''' <summary>Drops the controls added to the built-in bar.</summary>
        Public Sub Reset()
            ' The bar has no built-in controls in this stub, so Reset leaves it empty, while
            ' Office restores the bar's built-in controls.
            Controls.Items.Clear()
        End Sub
    End Class

    <DefaultMember("Item")>
    Public Class CommandBarControls
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of CommandBarControl)
        Private ReadOnly owner As CommandBarControl

        Friend Sub New(owner As CommandBarControl)
            Me.owner = owner
        End Sub

        Public Function Add(Optional Type As Object = Nothing, Optional Id As Object = Nothing, Optional Parameter As Object = Nothing, Optional Before As Object = Nothing, Optional Temporary As Object = Nothing) As CommandBarControl
            Dim t As Integer = If(IsNothing(Type) OrElse TypeOf Type Is Missing, 1, CInt(Type))
            Dim c As CommandBarControl
            ' Edit, drop-down and combo box types all become plain buttons here, where Office
            ' creates a combo box control for them; Id, Parameter and Temporary are ignored.
            If t = MsoControlType.msoControlPopup Then
                c = New CommandBarPopup()
            Else
                c = New CommandBarButton()
            End If
            c.Type = CType(t, MsoControlType)
            c.Parent = Me
            If IsNothing(Before) OrElse TypeOf Before Is Missing OrElse CInt(Before) < 1 OrElse CInt(Before) > Items.Count Then
                Items.Add(c)
            Else
                Items.Insert(CInt(Before) - 1, c)
            End If
            Return c
        End Function

        Default Public ReadOnly Property Item(Index As Object) As CommandBarControl
            Get
                If TypeOf Index Is String Then
                    For Each c In Items
                        If String.Equals(c.Caption, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return c
                    Next
                    Throw New ArgumentException("Invalid procedure call or argument")
                End If
                Return Items(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class CommandBarControl
        Private _controls As CommandBarControls
        Friend Parent As CommandBarControls
        Public Property Caption As String = ""
        Public Property BeginGroup As Boolean
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
        Public Property Tag As String = ""
        Public Property Type As MsoControlType

        ''' <summary>Sub-controls (a popup's items).</summary>
        Public ReadOnly Property Controls As CommandBarControls
            Get
                If _controls Is Nothing Then _controls = New CommandBarControls(Me)
                Return _controls
            End Get
        End Property

        Public Sub Delete(Optional Temporary As Object = Nothing)
            If Parent IsNot Nothing Then Parent.Items.Remove(Me)
        End Sub

        ''' <summary>Runs the control as a click would.</summary>
        Public Overridable Sub Execute()
        End Sub
    End Class

    Public Class CommandBarPopup
        Inherits CommandBarControl
    End Class

    Public Class CommandBarButton
        Inherits CommandBarControl
        Public Property FaceId As Integer
        Public Property Style As Integer

        Public Event Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        ''' <summary>Raises Click, as a user's click on the button does.</summary>
        Public Overrides Sub Execute()
            Dim cancel As Boolean = False
            RaiseEvent Click(Me, cancel)
        End Sub
    End Class

End Namespace
