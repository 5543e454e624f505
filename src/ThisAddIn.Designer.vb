'------------------------------------------------------------------------------
' The designer part of ThisAddIn and the Globals class, as the Office designer leaves them.
' The Application, CustomTaskPanes and VstoSmartTags fields are declared in ThisAddIn.vb.
'------------------------------------------------------------------------------
Partial Public NotInheritable Class ThisAddIn

    Public Sub New(ByVal factory As Global.Microsoft.Office.Tools.Excel.ApplicationFactory, ByVal serviceProvider As Global.System.IServiceProvider)
        MyBase.New(factory, serviceProvider, "AddIn", "ThisAddIn")
        Globals.Factory = factory
    End Sub

    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        Me.Application = Me.GetHostItem(Of Global.Microsoft.Office.Interop.Excel.Application)(GetType(Global.Microsoft.Office.Interop.Excel.Application), "Application")
        Globals.ThisAddIn = Me
        Me.CustomTaskPanes = New Global.Microsoft.Office.Tools.CustomTaskPaneCollection()
        Me.VstoSmartTags = New Global.Microsoft.Office.Tools.SmartTagCollection()
    End Sub

    Protected Overrides Sub FinishInitialization()
        Me.OnStartup()
    End Sub

    Protected Overrides Function CreateRibbonObjects() As Global.Microsoft.Office.Tools.Ribbon.IRibbonExtension()
        Return New Global.Microsoft.Office.Tools.Ribbon.IRibbonExtension() {New Ribbon1()}
    End Function
End Class

Partial Friend NotInheritable Class Globals

    Private Sub New()
        MyBase.New()
    End Sub

    Private Shared _ThisAddIn As ThisAddIn
    Private Shared _factory As Global.Microsoft.Office.Tools.Excel.ApplicationFactory
    Private Shared _ThisRibbonCollection As ThisRibbonCollection

    Friend Shared Property ThisAddIn() As ThisAddIn
        Get
            Return _ThisAddIn
        End Get
        Set(value As ThisAddIn)
            If (_ThisAddIn Is Nothing) Then
                _ThisAddIn = value
            Else
                Throw New System.NotSupportedException()
            End If
        End Set
    End Property

    Friend Shared Property Factory() As Global.Microsoft.Office.Tools.Excel.ApplicationFactory
        Get
            Return _factory
        End Get
        Set(value As Global.Microsoft.Office.Tools.Excel.ApplicationFactory)
            If (_factory Is Nothing) Then
                _factory = value
            Else
                Throw New System.NotSupportedException()
            End If
        End Set
    End Property

    Friend Shared ReadOnly Property Ribbons() As ThisRibbonCollection
        Get
            If (_ThisRibbonCollection Is Nothing) Then
                _ThisRibbonCollection = New ThisRibbonCollection(_factory.GetRibbonFactory())
            End If
            Return _ThisRibbonCollection
        End Get
    End Property
End Class
