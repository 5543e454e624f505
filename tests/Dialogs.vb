''' <summary>
''' Answers the message boxes a job shows, the way a user would click them: a WinForms timer on
''' the UI thread closes each one with the next answer queued for it, or with OK when none is
''' queued, and keeps the text it showed.
''' </summary>
Public NotInheritable Class Dialogs
    Implements IDisposable

    Private ReadOnly answers As New Queue(Of DialogResult)
    Private ReadOnly timer As New Timer With {.Interval = 200}
    Public ReadOnly Property Texts As New List(Of String)
    ''' <summary>Every form seen open since the host last tidied them away.</summary>
    Public ReadOnly Property Seen As New HashSet(Of Form)

    Public Sub New()
        AddHandler timer.Tick, AddressOf Answer
        timer.Start()
    End Sub

    ''' <summary>Starts a new round: these answers in order, and a fresh list of texts.</summary>
    Public Function Expect(ParamArray answersInOrder As DialogResult()) As Dialogs
        SyncLock answers
            answers.Clear()
            Texts.Clear()
            For Each a In answersInOrder
                answers.Enqueue(a)
            Next
        End SyncLock
        Return Me
    End Function

    Private Sub Answer(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            Seen.Add(f)
            Dim message = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If message IsNot Nothing AndAlso f.Visible Then
                SyncLock answers
                    Texts.Add(f.Text & ": " & CStr(message.GetValue(f)))
                    f.DialogResult = If(answers.Count > 0, answers.Dequeue(), DialogResult.OK)
                End SyncLock
                f.Close()
            End If
        Next
    End Sub

    ''' <summary>Ends the round: answers left over are dropped.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        SyncLock answers
            answers.Clear()
        End SyncLock
    End Sub
End Class
