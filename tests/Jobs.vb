''' <summary>Runs a job whose ribbon button opens a form, as a user does: once the form shows, act fills it in and presses OK.</summary>
Public Module Jobs
    ''' <summary>Call on the UI thread (inside host.Run).</summary>
    Public Sub Click(Of TForm As Form)(button As Microsoft.Office.Tools.Ribbon.RibbonButton, act As Action(Of TForm))
        Dim driver As New Timer With {.Interval = 200}
        AddHandler driver.Tick,
            Sub()
                Dim f = Application.OpenForms.OfType(Of TForm)().FirstOrDefault(Function(x) x.Visible)
                If f Is Nothing OrElse Dialogs.Showing() Then Exit Sub
                driver.Stop()
                act(f)
                If Not f.IsDisposed Then f.Close()
            End Sub
        driver.Start()
        button.PerformClick()
        driver.Dispose()
    End Sub
End Module
