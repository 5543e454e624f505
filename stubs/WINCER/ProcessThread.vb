' Stand-in for processThread of the maker's libraries WINCER_PF and PRISAREX_PF: the modeless
' "please wait" window the add-in shows during long work. Show(message) puts the window up on the
' caller's UI thread (a second UI thread pumping X events lets Mono's WinForms lose the event a text
' box's scroll waits for, and hang), or changes its message when it is already up; Close() takes it
' down. Both namespaces share the one window, so a message shown
' through either is taken down by either Close. Neither call ever throws: without a display the
' window simply does not appear.
Imports System.Drawing
Imports System.Windows.Forms

Namespace WINCER_PF

    Public NotInheritable Class processThread

        Private Sub New()
        End Sub

        Public Shared Sub Show(message As String)
            WaitWindow.ShowMessage(message)
        End Sub

        Public Shared Sub Close()
            WaitWindow.CloseWindow()
        End Sub

    End Class

    ''' <summary>The one wait window behind both processThread classes.</summary>
    Friend NotInheritable Class WaitWindow

        Private Shared ReadOnly Gate As New Object()
        Private Shared window As WaitForm

        Friend Shared Sub ShowMessage(message As String)
            Try
                SyncLock Gate
                    If window IsNot Nothing AndAlso Not window.IsDisposed Then
                        window.BeginInvoke(New Action(Of String)(AddressOf window.SetMessage), message)
                        Return
                    End If
                    window = New WaitForm(message)
                    window.Show()
                End SyncLock
            Catch
            End Try
        End Sub

        Friend Shared Sub CloseWindow()
            Try
                SyncLock Gate
                    Dim form As WaitForm = window
                    window = Nothing
                    If form Is Nothing OrElse form.IsDisposed Then Return
                    form.BeginInvoke(New MethodInvoker(AddressOf form.Close))
                End SyncLock
            Catch
            End Try
        End Sub

    End Class

    ''' <summary>A small borderless window on top of the others: the message and a moving bar.</summary>
    Friend Class WaitForm
        Inherits Form

        Private ReadOnly messageLabel As Label

        Friend Sub New(message As String)
            Text = "Please wait"
            FormBorderStyle = FormBorderStyle.FixedSingle
            ControlBox = False
            ShowInTaskbar = False
            TopMost = True
            StartPosition = FormStartPosition.CenterScreen
            ClientSize = New Size(420, 90)
            BackColor = Color.White

            messageLabel = New Label With {
                .Text = message,
                .Font = New Font("Segoe UI", 10.0!),
                .TextAlign = ContentAlignment.MiddleCenter,
                .Dock = DockStyle.Fill,
                .Padding = New Padding(8, 8, 8, 0)}
            Dim bar As New ProgressBar With {
                .Style = ProgressBarStyle.Marquee,
                .MarqueeAnimationSpeed = 40,
                .Dock = DockStyle.Bottom,
                .Height = 14}
            Controls.Add(messageLabel)
            Controls.Add(bar)
        End Sub

        Friend Sub SetMessage(message As String)
            messageLabel.Text = message
        End Sub

        ''' <summary>Shown without taking the focus from the window the user works in.</summary>
        Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
            Get
                Return True
            End Get
        End Property

    End Class

End Namespace

Namespace PRISAREX_PF

    Public NotInheritable Class processThread

        Private Sub New()
        End Sub

        Public Shared Sub Show(message As String)
            WINCER_PF.WaitWindow.ShowMessage(message)
        End Sub

        Public Shared Sub Close()
            WINCER_PF.WaitWindow.CloseWindow()
        End Sub

    End Class

End Namespace
