' Partial form class that builds its controls when constructed, releases its designer component
' container on disposal, and holds a quick-tip button and two date strings.
Imports System.ComponentModel
Imports System.Runtime.Remoting
Imports System.Security.Claims
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_StockSummaryItemwiseGroup
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit Dispose, and only when the container was
            ' created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' In Finally so base cleanup runs even if releasing components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to this button's events.
    ''' </summary>
    Friend WithEvents Btn_QuickTip As Button

#Region " Variable Declaration "

    Private StartDate1 As String = Nothing
    Private EndDate1 As String = Nothing
#End Region

End Class
