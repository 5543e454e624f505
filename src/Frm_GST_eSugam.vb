' Declares a designer-managed Windows Forms dialog whose fields hold its controls: a tab page with
' radio buttons in group boxes, start and end date pickers, a check box, a data grid with many
' text columns, and OK, Cancel, Help and quick-tip buttons. The constructor builds the controls
' through InitializeComponent. Dispose releases the components container before disposing the base
' form. Two private string fields hold a start and end date as text, apart from the date pickers.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Frm_GST_eSugam
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets any method in this partial class that names one of these fields in a Handles
    ''' clause receive its events. Assigning a new object to such a field moves those handlers to
    ''' the new object and unhooks the old one.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn8 As DataGridViewTextBoxColumn
    Friend WithEvents Rb_Custom As RadioButton
    Friend WithEvents Input As TabPage
    Friend WithEvents GroupBox1 As GroupBox
    ''' <summary>
    ''' Radio buttons exclude each other only among siblings in the same container. Moving one into
    ''' another group box therefore changes which choices switch each other off.
    ''' </summary>
    Friend WithEvents Rb_ShowPending As RadioButton
    Friend WithEvents Rb_ShowAll As RadioButton
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Rb_TallyGateway As RadioButton
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents Label2 As Label
    ''' <summary>
    ''' DateTimePicker.Value is a DateTime, while StartDate1 and EndDate1 are strings. Moving a date
    ''' between a picker and those fields needs a conversion whose text format both sides agree on.
    ''' </summary>
    Friend WithEvents Dtp_EndDate As DateTimePicker
    Friend WithEvents Dtp_StartDate As DateTimePicker
    Friend WithEvents Label6 As Label
    ''' <summary>
    ''' Each DataGridViewTextBoxColumn field is its own column object, and a column can belong to
    ''' only one grid at a time. The same field cannot be added to two grids.
    ''' </summary>
    Friend WithEvents DGV_Display As DataGridView
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdHelp As Button
    Friend WithEvents cmdOK As Button
    Friend WithEvents TabControl1 As CustomTabControl
    Friend WithEvents DataGridViewTextBoxColumn7 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn22 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn21 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn26 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn20 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As DataGridViewTextBoxColumn
    Friend WithEvents Chk_SeperateCol As CheckBox
    Friend WithEvents Column9 As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents Column10 As DataGridViewTextBoxColumn
    Friend WithEvents Column11 As DataGridViewTextBoxColumn
    Friend WithEvents Column12 As DataGridViewTextBoxColumn
    Friend WithEvents Column13 As DataGridViewTextBoxColumn
    Friend WithEvents Column4 As DataGridViewTextBoxColumn
    Friend WithEvents Column6 As DataGridViewTextBoxColumn
    Friend WithEvents Column7 As DataGridViewTextBoxColumn
    Friend WithEvents Column8 As DataGridViewTextBoxColumn
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Column5 As DataGridViewTextBoxColumn
    Friend WithEvents Column14 As DataGridViewTextBoxColumn
    Friend WithEvents Column15 As DataGridViewTextBoxColumn
    Friend WithEvents Column16 As DataGridViewTextBoxColumn
    Friend WithEvents Btn_QuickTip As Button

    ''' <summary>
    ''' Both start as Nothing, so any code that reads them before they are assigned must allow for
    ''' Nothing.
    ''' </summary>
    Private StartDate1 As String = Nothing
    Private EndDate1 As String = Nothing

    ''' <summary>
    ''' InitializeComponent has to run first, because every control field above is Nothing until it
    ''' is assigned. Any access to a control earlier in the constructor would throw a
    ''' NullReferenceException.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Only release the container when called through Dispose, not from a finalizer.
            ' components stays Nothing when the designer added no container-owned components, so
            ' the check also avoids a null call.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This sits in Finally so the base form and its controls are always disposed, even if
            ' components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
