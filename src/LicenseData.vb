' Handlers are wired to the base Startup and Shutdown events, but both handler bodies are empty.
Imports Microsoft.VisualBasic
Imports System
Partial Public Class LicenseData
    Private Sub LicenseData_Startup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Startup
    End Sub

    Private Sub LicenseData_Shutdown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shutdown

    End Sub

End Class
