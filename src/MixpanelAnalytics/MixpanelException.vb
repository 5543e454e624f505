' Wraps any failure from MixpanelClient calls, keeping the original cause as InnerException.
Namespace MixpanelAnalytics
Public Class MixpanelException
    Inherits Exception

    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class
End Namespace
