' Stand-in for the VSTO add-in runtime (Microsoft.Office.Tools, Microsoft.Office.Tools.Excel,
' Microsoft.VisualStudio.Tools.Applications.Runtime): the base class the add-in derives from, the
' factory handing it the Excel Application, and the entry point a host drives.
Imports System.Collections.Generic
Imports System.ComponentModel

Namespace Microsoft.VisualStudio.Tools.Applications.Runtime

    ''' <summary>What a host drives: Initialize, FinishInitialization, then OnShutdown.</summary>
    Public Interface IEntryPoint
        Sub Initialize(serviceProvider As IServiceProvider)
        Sub FinishInitialization()
        Sub OnShutdown()
        ReadOnly Property Ribbons As Microsoft.Office.Tools.Ribbon.RibbonBase()
    End Interface

    <AttributeUsage(AttributeTargets.Class)>
    Public Class StartupObjectAttribute
        Inherits Attribute
        Public Sub New(index As Integer)
            Me.Index = index
        End Sub
        Public ReadOnly Property Index As Integer
    End Class

End Namespace

Namespace Microsoft.Office.Tools

    Public MustInherit Class AddInBase
        Inherits Component
        Implements Microsoft.VisualStudio.Tools.Applications.Runtime.IEntryPoint

        Private ReadOnly factory As Microsoft.Office.Tools.Excel.ApplicationFactory
        Private serviceProvider As IServiceProvider
        Private ribbonObjects As Microsoft.Office.Tools.Ribbon.RibbonBase() = New Microsoft.Office.Tools.Ribbon.RibbonBase() {}

        Public Event Startup As EventHandler
        Public Event Shutdown As EventHandler
        Public Event BindingContextChanged As EventHandler

        Protected Sub New(factory As Microsoft.Office.Tools.Excel.ApplicationFactory, serviceProvider As IServiceProvider, primaryCookie As String, identifier As String)
            Me.factory = factory
            Me.serviceProvider = serviceProvider
            Me.PrimaryCookie = primaryCookie
            Me.Identifier = identifier
        End Sub

        Public ReadOnly Property PrimaryCookie As String
        Public ReadOnly Property Identifier As String

        Protected Overridable Sub Initialize()
        End Sub

        Protected Overridable Sub FinishInitialization()
        End Sub

        Protected Overridable Sub OnStartup()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnShutdown()
            RaiseEvent Shutdown(Me, EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnBindingContextChanged(e As EventArgs)
            RaiseEvent BindingContextChanged(Me, e)
        End Sub

        Protected Overridable Function CreateRibbonObjects() As Microsoft.Office.Tools.Ribbon.IRibbonExtension()
            Return New Microsoft.Office.Tools.Ribbon.IRibbonExtension() {}
        End Function

        ''' <summary>
        ''' This stub ignores the cookie and returns whatever the service provider gives for the
        ''' type, cast to T, or Nothing when it has none. In VSTO the cookie names the host item
        ''' that is asked of the host.
        ''' </summary>
        Protected Function GetHostItem(Of T)(type As Type, cookie As String) As T
            Return CType(serviceProvider.GetService(type), T)
        End Function

        Private Sub EntryInitialize(serviceProvider As IServiceProvider) Implements Microsoft.VisualStudio.Tools.Applications.Runtime.IEntryPoint.Initialize
            Me.serviceProvider = serviceProvider
            Initialize()
        End Sub

        Private Sub EntryFinishInitialization() Implements Microsoft.VisualStudio.Tools.Applications.Runtime.IEntryPoint.FinishInitialization
            ' As in Office, the ribbons are created and loaded before the add-in's Startup.
            Dim list As New List(Of Microsoft.Office.Tools.Ribbon.RibbonBase)
            For Each r In If(CreateRibbonObjects(), New Microsoft.Office.Tools.Ribbon.IRibbonExtension() {})
                Dim rb = TryCast(r, Microsoft.Office.Tools.Ribbon.RibbonBase)
                If rb IsNot Nothing Then list.Add(rb)
            Next
            ribbonObjects = list.ToArray()
            For Each rb In ribbonObjects
                rb.PerformLoad()
            Next
            FinishInitialization()
        End Sub

        Private Sub EntryOnShutdown() Implements Microsoft.VisualStudio.Tools.Applications.Runtime.IEntryPoint.OnShutdown
            OnShutdown()
        End Sub

        Private ReadOnly Property EntryRibbons As Microsoft.Office.Tools.Ribbon.RibbonBase() Implements Microsoft.VisualStudio.Tools.Applications.Runtime.IEntryPoint.Ribbons
            Get
                Return ribbonObjects
            End Get
        End Property
    End Class

    ''' <summary>
    ''' This stub is only a plain list of objects. The VSTO collection's Add takes a user control
    ''' and a title, and it creates and returns the custom task pane.
    ''' </summary>
    Public Class CustomTaskPaneCollection
        Inherits List(Of Object)
    End Class

    Public Class SmartTagCollection
        Inherits List(Of Object)
    End Class

End Namespace

Namespace Microsoft.Office.Tools.Excel

    ''' <summary>Hands the Excel Application (and the ribbon factory) to the add-in.</summary>
    Public Class ApplicationFactory
        Implements IServiceProvider
        Private ReadOnly app As Microsoft.Office.Interop.Excel.Application
        Private ReadOnly ribbonFactory As New Microsoft.Office.Tools.Ribbon.RibbonFactory()

        Public Sub New(application As Microsoft.Office.Interop.Excel.Application)
            app = application
        End Sub

        Public Function GetService(serviceType As Type) As Object Implements IServiceProvider.GetService
            If serviceType IsNot Nothing AndAlso serviceType.IsInstanceOfType(app) Then Return app
            If serviceType Is GetType(Microsoft.Office.Tools.Ribbon.RibbonFactory) Then Return ribbonFactory
            Return Nothing
        End Function

        Public Function GetRibbonFactory() As Microsoft.Office.Tools.Ribbon.RibbonFactory
            Return ribbonFactory
        End Function
    End Class

    ''' <summary>The host container of a document-level worksheet item.</summary>
    Public Class ExcelLocale1033
        Public ReadOnly Property Controls As New List(Of Object)
    End Class

    Public Class WorksheetBase
        Inherits Component
        Public Event Startup As EventHandler
        Public Event Shutdown As EventHandler

        Public Sub New(hostContainer As ExcelLocale1033, worksheet As Microsoft.Office.Interop.Excel.Worksheet)
            Me.HostContainer = hostContainer
            Me.InnerObject = worksheet
        End Sub

        Public ReadOnly Property HostContainer As ExcelLocale1033
        Public ReadOnly Property InnerObject As Microsoft.Office.Interop.Excel.Worksheet

        Protected Overridable Sub OnStartup()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnShutdown()
            RaiseEvent Shutdown(Me, EventArgs.Empty)
        End Sub
    End Class

End Namespace
