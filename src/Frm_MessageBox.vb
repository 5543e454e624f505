''' <summary>
''' Closes the form by itself about 1.5 seconds after it loads, using a one-shot timer since
''' AutoReset is False. The Elapsed event runs off the UI thread, so CloseForm re-invokes itself
''' through the delegate on the form's thread before calling Close. On closing, the timer is
''' stopped, unhooked and disposed, and the Nothing check guards against repeating this.
''' </summary>
Public Class Frm_MessageBox

    Private _Timer As System.Timers.Timer

    Private Sub Frm_MessageBox_Load(sender As Object, e As EventArgs) Handles Me.Load
        _Timer = New System.Timers.Timer
        _Timer.AutoReset = False
        _Timer.Interval = 1500
        _Timer.Enabled = True
        _Timer.Start()
        AddHandler _Timer.Elapsed, AddressOf OnTimedEvent
    End Sub

    Private Sub CloseForm()
        If Me.InvokeRequired Then
            Dim d As New CloseFormCallback(AddressOf CloseForm)
            Me.Invoke(d, Nothing)
        Else
            Me.Close()
        End If
    End Sub


    Private Delegate Sub CloseFormCallback()


    Private Sub OnTimedEvent(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        CloseForm()
    End Sub

    Private Sub Frm_MessageBox_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If _Timer IsNot Nothing Then
            _Timer.Stop()
            RemoveHandler _Timer.Elapsed, AddressOf OnTimedEvent
            _Timer.Dispose()
            _Timer = Nothing
        End If
    End Sub

End Class
