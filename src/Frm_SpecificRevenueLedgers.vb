' Declares the controls and working state of a Windows Forms dialog: a checked list box, combo
' box, text box, buttons, check boxes and group boxes, plus two autocomplete string collections,
' two string lists and two string fields. The constructor runs InitializeComponent, and Dispose
' releases the component container before the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Frm_SpecificRevenueLedgers
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Chk_SelectLedger As CheckedListBox
    Friend WithEvents Cbo_LedgerName As ComboBox
    Friend WithEvents Btn_LoadLedger As Button
    Friend WithEvents Txt_Containing As TextBox
    Friend WithEvents Grp_Grouped As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Chk_ShowOpBal As CheckBox
    Friend WithEvents Chk_ShowClBal As CheckBox
    Friend WithEvents Chk_ShowTrans As CheckBox
    Friend WithEvents Grp_SelectBy As GroupBox
    Friend WithEvents Btn_Help As Button
    Friend WithEvents Btn_OK As Button
    Friend WithEvents Grp_Containing As GroupBox

    ''' <summary>
    ''' Created as field initializers, so each collection and list exists before InitializeComponent
    ''' runs in the constructor.
    ''' </summary>
    Private MySource As New AutoCompleteStringCollection()
    Private lst As New List(Of String)
    Private MySource1 As New AutoCompleteStringCollection()
    Private lst1 As New List(Of String)
    ''' <summary>
    ''' Starts as Nothing rather than an empty string, so code reading these fields must allow for
    ''' Nothing.
    ''' </summary>
    Private LedgerName As String = Nothing
    Private ContainsLedger As String = Nothing

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if disposing the container throws.
        Try
            ' Managed components are released only when disposing is True, not on the finalizer
            ' path, and only if the container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
