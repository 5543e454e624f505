' Holds the state fields of the sales preview form, builds its controls in the constructor and
' releases the designer's components when the form is disposed.
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports WINCER_GRD
Imports System
Imports System.Collections.Generic
Imports g = System.Drawing
Imports System.String
Imports System.Xml.XPath
Partial Public Class Frm_PreviewSales
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Public dtpreviewdata As New DataTable
    Public Loadtallydata As Boolean = False
    Dim editModeOn As Boolean = False
    Dim MandatoryInvalidCnt As Integer = 0
    Dim SelCompanies As New List(Of String)
    Public ListofLedgers As New List(Of String)
    Dim Noreloadledgers As Boolean = False
    Dim DebitCreditValid As Integer = 0
    Dim NoreloadVoucherTypes As Boolean = False
    Dim ListofVoucherTypes As New List(Of String)
    Public CCAvailable As Boolean = False
    Public BWAvailable As Boolean = False
    Public InventoriesAvailable As Boolean = False

    Dim listOfledgerstoTest As New List(Of String)

    ''' <summary>
    ''' InitializeComponent creates the form's controls, so it has to run before anything uses them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit Dispose call, not during finalization,
            ' and only when the container exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Being in Finally, the base Form is disposed even when disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
