<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_ValidateTemplate
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Starts False, so any code that reads it before it is assigned gets False.
    ''' </summary>
    Public norecords As Boolean = False

    ''' <summary>
    ''' InitializeComponent must run before anything else in the constructor, because every control
    ''' field here is Nothing until it creates them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' disposing is False when this runs from the finalizer, where other managed objects
            ' must not be touched, and components stays Nothing when no designer component needed
            ' a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Finally makes sure the base form still releases its own handle and controls even if
            ' disposing the component list throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
