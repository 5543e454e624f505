' Holds the form's chart title, data lists and drawing state, builds the designer controls when
' the form is constructed, and releases designer components when it is disposed.
Partial Public Class FrmNavigate
    Inherits System.Windows.Forms.Form

    Private title1 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title

    Public x As ArrayList = New ArrayList
    Public y As ArrayList = New ArrayList
    Public Ref As ArrayList = New ArrayList
    Public xylist As ArrayList = New ArrayList
    Public xxList As ArrayList = New ArrayList
    Public TrendList As ArrayList = New ArrayList
    Public GrpList As ArrayList = New ArrayList
    Public ForeCastXaxsis As ArrayList = New ArrayList
    Public ForeCastYaxsis As ArrayList = New ArrayList
    Public Serieslist As ArrayList = New ArrayList
    Public SaveFieldState As Single = 0.0F
    Private IsPaintingDone As Boolean = False
    Private m_Rnd As New Random

    Private ValidateQry As Boolean = True
    Private pIncrementMe As Boolean = False
    Private angle As Integer = 0

    ''' <summary>
    ''' Runs InitializeComponent so the designer-created controls exist once construction finishes.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Frees components only on explicit disposal and only when the designer created it.
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
        Finally
            ' Sits in Finally so the base Form still cleans up even if disposing components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
