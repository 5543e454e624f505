' Stand-in for Excel as the add-in's host: creates the Application with one empty workbook, starts
' the add-in through its VSTO entry point (Initialize, FinishInitialization: Startup, ribbons, Load)
' and hands out what a test or the window needs. No window is needed to use it.
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports Excel = Microsoft.Office.Interop.Excel

Namespace ExcelHost

    Public Class Host
        Private ReadOnly _application As Excel.Application
        Private ReadOnly _addIn As T_CAAT.ThisAddIn

        Private Sub New(application As Excel.Application, addIn As T_CAAT.ThisAddIn)
            _application = application
            _addIn = addIn
        End Sub

        ''' <summary>Starts Excel's stand-in with one empty workbook and loads the add-in into it.</summary>
        Public Shared Function Start() As Host
            Dim app As New Excel.Application()
            app.Workbooks.Add()
            Dim factory As New Microsoft.Office.Tools.Excel.ApplicationFactory(app)
            Dim addIn As New T_CAAT.ThisAddIn(factory, factory)
            Dim entry = CType(addIn, IEntryPoint)
            entry.Initialize(factory)
            entry.FinishInitialization()
            Return New Host(app, addIn)
        End Function

        Public ReadOnly Property Application As Excel.Application
            Get
                Return _application
            End Get
        End Property

        Public ReadOnly Property AddIn As T_CAAT.ThisAddIn
            Get
                Return _addIn
            End Get
        End Property

        Public ReadOnly Property Ribbons As RibbonBase()
            Get
                Return CType(_addIn, IEntryPoint).Ribbons
            End Get
        End Property

        ''' <summary>Closes the add-in as Excel does on exit (its Shutdown event).</summary>
        Public Sub Shutdown()
            CType(_addIn, IEntryPoint).OnShutdown()
        End Sub
    End Class

    Public Module Program
        <STAThread>
        Public Sub Main()
            System.Windows.Forms.Application.EnableVisualStyles()
            Dim h = Host.Start()
            Dim form As New HostForm(h.Application, h.Ribbons)
            AddHandler form.FormClosed, Sub() h.Shutdown()
            System.Windows.Forms.Application.Run(form)
        End Sub
    End Module

End Namespace
