' Stand-in for the VSTO ribbon designer runtime (Microsoft.Office.Tools.Ribbon): the factory the
' generated InitializeComponent calls, tabs/groups/menus/buttons holding their designer properties,
' and PerformLoad/PerformClick for a host to raise Load and Click.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing

Namespace Microsoft.Office.Tools.Ribbon

    Public Delegate Sub RibbonControlEventHandler(sender As Object, e As RibbonControlEventArgs)
    Public Delegate Sub RibbonUIEventHandler(sender As Object, e As RibbonUIEventArgs)

    Public Interface IRibbonExtension
    End Interface

    Public Class RibbonControlEventArgs
        Inherits EventArgs
        Public Sub New(control As RibbonControl)
            Me.Control = control
        End Sub
        Public ReadOnly Property Control As RibbonControl
    End Class

    Public Class RibbonUIEventArgs
        Inherits EventArgs
        Public Sub New(ribbon As RibbonBase)
            Me.Ribbon = ribbon
        End Sub
        Public ReadOnly Property Ribbon As RibbonBase
    End Class

    ''' <summary>Items, Groups and Tabs of the ribbon designer.</summary>
    Public Class RibbonComponentCollection(Of T As RibbonComponent)
        Inherits System.Collections.ObjectModel.Collection(Of T)
        Private ReadOnly owner As RibbonComponent
        Friend Sub New(owner As RibbonComponent)
            Me.owner = owner
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
            If item IsNot Nothing Then item.Parent = owner
        End Sub
    End Class

    Public Class RibbonComponent
        Inherits Component
        Public Property Name As String = ""
        Public Property Tag As Object
        Public Property Parent As RibbonComponent

        ''' <summary>
        ''' The three layout methods do nothing in this stub. In VSTO they suspend, resume and force
        ''' the ribbon control's layout logic, as Windows Forms controls do.
        ''' </summary>
        Public Sub SuspendLayout()
        End Sub
        Public Sub ResumeLayout(Optional performLayout As Boolean = True)
        End Sub
        Public Sub PerformLayout()
        End Sub
    End Class

    Public Class RibbonControl
        Inherits RibbonComponent
        Public Property Label As String = ""
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
        Public Property KeyTip As String = ""

        ''' <summary>The control's id: its designer name.</summary>
        Public ReadOnly Property Id As String
            Get
                Return Name
            End Get
        End Property
    End Class

    Public Class RibbonTab
        Inherits RibbonControl
        Public Sub New()
            Groups = New RibbonComponentCollection(Of RibbonGroup)(Me)
        End Sub
        Public ReadOnly Property Groups As RibbonComponentCollection(Of RibbonGroup)
        Public Property ControlId As Object
    End Class

    Public Class RibbonGroup
        Inherits RibbonControl
        Public Sub New()
            Items = New RibbonComponentCollection(Of RibbonControl)(Me)
        End Sub
        Public ReadOnly Property Items As RibbonComponentCollection(Of RibbonControl)
    End Class

    Public Class RibbonButton
        Inherits RibbonControl
        Public Property Image As Image
        Public Property ImageName As String = ""
        Public Property OfficeImageId As String = ""
        Public Property ShowImage As Boolean
        Public Property ShowLabel As Boolean = True
        Public Property ScreenTip As String = ""
        Public Property SuperTip As String = ""
        Public Property Description As String = ""
        Public Property ControlSize As Microsoft.Office.Core.RibbonControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeRegular

        Public Event Click As RibbonControlEventHandler

        ''' <summary>Raises Click as a user's click on the button does.</summary>
        Public Sub PerformClick()
            RaiseEvent Click(Me, New RibbonControlEventArgs(Me))
        End Sub
    End Class

    Public Class RibbonMenu
        Inherits RibbonControl
        Public Sub New()
            Items = New RibbonComponentCollection(Of RibbonControl)(Me)
        End Sub
        Public ReadOnly Property Items As RibbonComponentCollection(Of RibbonControl)
        Public Property Image As Image
        Public Property ShowImage As Boolean
        Public Property ShowLabel As Boolean = True
        Public Property ScreenTip As String = ""
        Public Property SuperTip As String = ""
        Public Property Description As String = ""
        Public Property Dynamic As Boolean
        Public Property ControlSize As Microsoft.Office.Core.RibbonControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeRegular
        Public Property ItemSize As Microsoft.Office.Core.RibbonControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeRegular
    End Class

    Public Class RibbonSeparator
        Inherits RibbonControl
        Public Property Title As String = ""
    End Class

    Public Class RibbonDropDownItem
        Inherits RibbonComponent
        Public Property Label As String = ""
        Public Property Image As Image
    End Class

    Public Class RibbonComboBox
        Inherits RibbonControl
        Public Sub New()
            Items = New RibbonComponentCollection(Of RibbonDropDownItem)(Me)
        End Sub
        Public ReadOnly Property Items As RibbonComponentCollection(Of RibbonDropDownItem)
        Public Property Text As String = ""
        Public Property ScreenTip As String = ""
        Public Property SuperTip As String = ""
        Public Property Image As Image
        Public Property ShowImage As Boolean

        Public Event TextChanged As RibbonControlEventHandler

        Public Sub PerformTextChanged()
            RaiseEvent TextChanged(Me, New RibbonControlEventArgs(Me))
        End Sub
    End Class

    ''' <summary>Creates designer controls and keeps the ribbons built with it.</summary>
    Public Class RibbonFactory
        Friend ReadOnly Ribbons As New List(Of RibbonBase)

        Public Function CreateRibbonTab() As RibbonTab
            Return New RibbonTab()
        End Function
        Public Function CreateRibbonGroup() As RibbonGroup
            Return New RibbonGroup()
        End Function
        Public Function CreateRibbonButton() As RibbonButton
            Return New RibbonButton()
        End Function
        Public Function CreateRibbonMenu() As RibbonMenu
            Return New RibbonMenu()
        End Function
        Public Function CreateRibbonSeparator() As RibbonSeparator
            Return New RibbonSeparator()
        End Function
        Public Function CreateRibbonComboBox() As RibbonComboBox
            Return New RibbonComboBox()
        End Function
        Public Function CreateRibbonDropDownItem() As RibbonDropDownItem
            Return New RibbonDropDownItem()
        End Function
    End Class

    Public Class RibbonBase
        Inherits Component
        Implements IRibbonExtension

        Public Sub New(factory As RibbonFactory)
            Me.Factory = factory
            Tabs = New RibbonComponentCollection(Of RibbonTab)(Nothing)
            If factory IsNot Nothing Then factory.Ribbons.Add(Me)
        End Sub

        Public ReadOnly Property Factory As RibbonFactory
        Public Property RibbonType As String = ""
        Public Property Name As String = ""
        Public ReadOnly Property Tabs As RibbonComponentCollection(Of RibbonTab)

        Public Event Load As RibbonUIEventHandler

        ''' <summary>
        ''' These layout methods are empty here as well. In VSTO they suspend, resume and force the
        ''' ribbon's layout.
        ''' </summary>
        Public Sub SuspendLayout()
        End Sub
        Public Sub ResumeLayout(Optional performLayout As Boolean = True)
        End Sub
        Public Sub PerformLayout()
        End Sub

        ''' <summary>Raises Load, as Office does once the ribbon is shown.</summary>
        Public Sub PerformLoad()
            RaiseEvent Load(Me, New RibbonUIEventArgs(Me))
        End Sub
    End Class

    Public MustInherit Class RibbonCollectionBase
        Implements IEnumerable(Of RibbonBase)
        Private ReadOnly factory As RibbonFactory

        Protected Sub New(factory As RibbonFactory)
            Me.factory = factory
        End Sub

        ''' <summary>The ribbon of type T built with this factory.</summary>
        Protected Function GetRibbon(Of T As RibbonBase)() As T
            For Each r In factory.Ribbons
                If TypeOf r Is T Then Return DirectCast(r, T)
            Next
            Return Nothing
        End Function

        Public Function GetEnumerator() As IEnumerator(Of RibbonBase) Implements IEnumerable(Of RibbonBase).GetEnumerator
            Return factory.Ribbons.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

End Namespace
