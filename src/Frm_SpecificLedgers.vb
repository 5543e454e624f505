' A Windows form with check boxes, a combo box, buttons and labels, plus auto-complete
' collections, string lists and two string fields that each instance creates empty or Nothing; the
' constructor builds the controls, and Dispose releases the component container before the base
' form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_SpecificLedgers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds designer components; Dispose releases it only when it is not Nothing.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Chk_ShowOpBal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ShowClBal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ShowTrans As System.Windows.Forms.CheckBox
    Friend WithEvents Btn_Help As System.Windows.Forms.Button
    Friend WithEvents Btn_OK As System.Windows.Forms.Button
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Cb_PrimaryGroupList As System.Windows.Forms.ComboBox
    Friend WithEvents Chk_PrimaryGroup As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button

    ''' <summary>
    ''' Field initializers run before the constructor body, so these exist before
    ''' InitializeComponent.
    ''' </summary>
    Dim MySource As New AutoCompleteStringCollection()
    Dim lst As New List(Of String)
    Dim lst1 As New List(Of String)
    Dim MySource1 As New AutoCompleteStringCollection()
    Dim LedgerName As String = Nothing
    Dim ContainsLedger As String = Nothing

    ''' <summary>
    ''' InitializeComponent must run first so the WithEvents control fields are set before other
    ''' setup uses them.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block runs base disposal even if releasing the components throws.
        Try
            ' When disposing is False, the managed components are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
