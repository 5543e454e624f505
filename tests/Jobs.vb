''' <summary>Runs a job whose ribbon button opens a form, as a user does: once the form shows, act fills it in and presses OK.</summary>
Public Module Jobs
    ''' <summary>Call on the UI thread (inside host.Run).</summary>
    Public Sub Click(Of TForm As Form)(button As Microsoft.Office.Tools.Ribbon.RibbonButton, act As Action(Of TForm))
        Run(Of TForm)(AddressOf button.PerformClick, act)
    End Sub

    ''' <summary>Runs start (a click); when its TForm shows, act fills it in and clicks, then the form is closed.</summary>
    Public Sub Run(Of TForm As Form)(start As Action, act As Action(Of TForm))
        Dim driver As New Timer With {.Interval = 200}
        AddHandler driver.Tick,
            Sub()
                Dim f = Application.OpenForms.OfType(Of TForm)().FirstOrDefault(Function(x) x.Visible)
                ' Not before its Load has ended (a message box of Load's lets the timer tick inside Load).
                If f Is Nothing OrElse Not CBool(GetType(Form).GetField("shown_raised", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)) Then Exit Sub
                driver.Stop()
                act(f)
                If Not f.IsDisposed Then f.Close()
            End Sub
        driver.Start()
        start()
        driver.Dispose()
    End Sub
End Module
