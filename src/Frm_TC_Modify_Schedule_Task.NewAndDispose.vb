Imports System.ComponentModel
Imports System.Runtime.InteropServices.ComTypes
Imports System.Security.Cryptography
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Microsoft.Win32.TaskScheduler
Imports Mixpanel
Imports WINCER_GRD.Wincer_grd

Partial Public Class Frm_TC_Modify_Schedule_Task
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms

    Public Task_ID As Integer = 0
    Private TaskStatus As Boolean = True

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Skipped when called from the finalizer, where other managed objects may already have
            ' been collected.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs in Finally so the base form still releases its handle even if disposing the
            ' components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
