Imports System.Threading

''' <summary>
''' Starts the add-in once in the host stand-in, on one UI thread with its own message loop, and runs
''' each test's steps on that thread, as Excel runs the add-in's code on its own.
''' </summary>
Public Class HostFixture
    Implements IDisposable

    Private ReadOnly uiThread As Thread
    Private marshal As Control
    Private startError As Exception
    Private dialogs As Dialogs
    Public ReadOnly Property Host As ExcelHost.Host

    Public Sub New()
        ' A fresh install: no data folders left by an earlier run.
        Dim data = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        For Each folder In {"PRISAREX", "WINCER"}
            If IO.Directory.Exists(IO.Path.Combine(data, folder)) Then IO.Directory.Delete(IO.Path.Combine(data, folder), True)
        Next
        Dim ready As New ManualResetEventSlim()
        uiThread = New Thread(
            Sub()
                Try
                    marshal = New Control()
                    marshal.CreateControl()
                    dialogs = New Dialogs()
                    _Host = ExcelHost.Host.Start()
                Catch ex As Exception
                    startError = ex
                End Try
                ready.Set()
                Application.Run()
            End Sub)
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.IsBackground = True
        uiThread.Start()
        ready.Wait()
        If startError IsNot Nothing Then Throw New InvalidOperationException("The add-in did not start.", startError)
    End Sub

    ''' <summary>Runs the steps on the UI thread and waits for them; their exception comes back here.</summary>
    Public Sub Run(steps As Action)
        Dim failure As Exception = Nothing
        marshal.Invoke(CType(Sub()
                                 Try
                                     steps()
                                 Catch ex As Exception
                                     failure = ex
                                 End Try
                                 Tidy()
                             End Sub, MethodInvoker))
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>
    ''' Disposes the forms the steps closed but left undisposed, as a dialog a handler shows and never disposes,
    ''' and lets pending finalizers run while this UI thread waits. Left to the finalizer thread while the UI thread
    ''' draws, libgdiplus can free a region or font twice and abort Mono.
    ''' </summary>
    Private Sub Tidy()
        For Each f In dialogs.Seen.Where(Function(x) Not x.IsDisposed AndAlso Not x.Visible).ToList()
            f.Dispose()
        Next
        dialogs.Seen.Clear()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>Answers the dialogs the next steps open with these answers, in order (see Dialogs).</summary>
    Public Function Answering(ParamArray answers As DialogResult()) As Dialogs
        Return dialogs.Expect(answers)
    End Function

    Public ReadOnly Property Excel As Microsoft.Office.Interop.Excel.Application
        Get
            Return Host.Application
        End Get
    End Property

    Public ReadOnly Property Ribbon As T_CAAT.Ribbon1
        Get
            Return T_CAAT.Globals.Ribbons.Ribbon1
        End Get
    End Property

    ''' <summary>The names of the active workbook's sheets.</summary>
    Public Function SheetNames() As List(Of String)
        Dim names As New List(Of String)
        For Each ws In Excel.ActiveWorkbook.Worksheets
            names.Add(ws.Name)
        Next
        Return names
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Run(Sub() Host.Shutdown())
        ' The UI thread's loop ends before the runner exits.
        marshal.BeginInvoke(New MethodInvoker(AddressOf Application.ExitThread))
        uiThread.Join(10000)
    End Sub
End Class

<CollectionDefinition("Host")>
Public Class HostCollection
    Implements ICollectionFixture(Of HostFixture)
End Class
