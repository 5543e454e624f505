' Declares the controls of a Windows Forms dialog and the per-instance state it works with. The
' controls include OK, Cancel and Help buttons, two data grids, start and end date pickers, check
' boxes, radio buttons, a checked list box and a rich text box. The constructor builds the
' controls through InitializeComponent, and the Dispose override releases the designer's component
' container before the base form tears down its window and child controls. The string fields and
' the ArrayList hold state that the form's other code shares through the form's lifetime.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_BankBook
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses elsewhere in the partial class attach to these controls.
    ''' Assigning a different object to one of these fields moves those handlers to the new object.
    ''' Friend exposes each control to the rest of the assembly.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TabControl1 As System.Windows.Forms.CustomTabControl
    Friend WithEvents Input As System.Windows.Forms.TabPage
    Friend WithEvents DGV_Display As System.Windows.Forms.DataGridView
    Friend WithEvents Chk_ShowNarrations As System.Windows.Forms.CheckBox
    Friend WithEvents Rb_Summary As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Details As System.Windows.Forms.RadioButton
    Friend WithEvents DGV_Display1 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RTxt_XML As System.Windows.Forms.RichTextBox
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Dtp_EndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Dtp_StartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Grp_OBCB As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_Greater As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_All As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_OBCB As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Chk_PartyLedName As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Unlike the other Chk_ fields, which are CheckBox controls, this one is a CheckedListBox, so
    ''' it holds several checkable items rather than a single checked state.
    ''' </summary>
    Friend WithEvents Chk_Grpledger As System.Windows.Forms.CheckedListBox
    Friend WithEvents Txt_StartingPeriod As System.Windows.Forms.TextBox
    Friend WithEvents Txt_EndingPeriod As System.Windows.Forms.TextBox
    Friend WithEvents Chk_BBOBCB As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Trans_PriGrp As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Trans_Parent As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_TransType As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SeperateWorkSheet As System.Windows.Forms.CheckBox
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button

    ''' <summary>
    ''' Class-level Dim fields are Private and belong to each form instance, so two open copies of
    ''' the form do not share them. Each one stays Nothing until some code assigns it.
    ''' </summary>
    Dim TblName As String = Nothing
    Dim SheetFileName As String = Nothing
    Dim Result As String = Nothing
    Dim Ledger As String = Nothing
    Dim LedgerName As String = Nothing
    Dim EndDate1 As String = Nothing
    Dim StartDate1 As String = Nothing
    ''' <summary>
    ''' The list is created along with the form, so it exists before the constructor body runs.
    ''' ArrayList stores Object, so code that reads items back must convert them to their real type.
    ''' </summary>
    Dim AryLedgerName As New ArrayList

    ''' <summary>
    ''' Every control field stays Nothing until InitializeComponent runs. Any code added to this
    ''' constructor that touches a control must therefore come after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if releasing the component container
        ' throws.
        Try
            ' disposing is True on an explicit Dispose call. When it is False, other managed
            ' objects may already be finalized and must not be touched. components stays Nothing
            ' when no component was ever placed in the container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Form call frees the window handle and disposes the child controls, so it
            ' must run on both the normal path and the exception path.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
