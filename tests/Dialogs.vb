''' <summary>
''' Answers the message boxes and dialogs a job opens, the way a user would click them: a
''' WinForms timer on the UI thread closes each new modal window with the answer queued for it.
''' </summary>
Public NotInheritable Class Dialogs
    Implements IDisposable

    Private ReadOnly answers As New Queue(Of DialogResult)
    Private ReadOnly timer As New Timer With {.Interval = 200}
    Public ReadOnly Property Texts As New List(Of String)

    Public Sub New(ParamArray answersInOrder As DialogResult())
        For Each a In answersInOrder
            answers.Enqueue(a)
        Next
        AddHandler timer.Tick, AddressOf Answer
        timer.Start()
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.Modal AndAlso f.Visible Then
                Dim message = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Texts.Add(f.Text & ": " & If(message IsNot Nothing, CStr(message.GetValue(f)), String.Join(" ", f.Controls.Cast(Of Control)().Select(Function(c) c.Text))))
                f.DialogResult = If(answers.Count > 0, answers.Dequeue(), DialogResult.OK)
                f.Close()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Stop()
        timer.Dispose()
    End Sub
End Class
