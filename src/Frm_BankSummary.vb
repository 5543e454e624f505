' Declares the form's controls as WithEvents fields, adds two string fields for a start and end
' date, and supplies the constructor and the disposal logic. The two Imports bring the members of
' those namespaces into scope without qualification. Construction must call InitializeComponent
' before any control field is used. Disposal releases the component container and then always
' hands off to the base form, even if that release fails.
Imports WINCER_GRD.T_GridDefinations.grid_definations
Imports WINCER_GRD.T_XL_ApplicationClass.XL_Commands


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_BankSummary
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every control below is declared WithEvents, so assigning a new instance to the field moves
    ''' any Handles-clause event handlers onto that instance. Each field stays Nothing until the
    ''' constructor's setup call assigns it.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.CustomTabControl

    Friend WithEvents Input As System.Windows.Forms.TabPage
    Friend WithEvents Rb_Summary As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Details As System.Windows.Forms.RadioButton
    Friend WithEvents DGV_Display As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_Grouped As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_LedgerWise As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_ShowOpBal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ShowClBal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ShowTrans As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ShowAllAcs As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_ShowNetTrans As System.Windows.Forms.CheckBox
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Chk_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_TallyGateway As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Dtp_EndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Dtp_StartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Rb_Custom As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button

    ''' <summary>
    ''' Both date strings begin as Nothing rather than an empty string, so any code that reads them
    ''' must check for Nothing first.
    ''' </summary>
    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing

    ''' <summary>
    ''' InitializeComponent has to run first. Until it does, every control field above is Nothing,
    ''' and touching one throws a NullReferenceException.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally ensures the base form still releases its own resources even if disposing
        ' the container throws.
        Try
            ' components is disposed only on the explicit Dispose path. When disposing is False
            ' the call comes from finalization, where other managed objects may already have been
            ' collected. components may also be Nothing if no container was ever created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
