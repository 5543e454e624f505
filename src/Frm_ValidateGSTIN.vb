' Declares the controls of a Windows Forms dialog for GSTIN validation settings, holds three
' private string fields, and handles disposal. The constructor runs InitializeComponent first,
' because every WithEvents control field below stays Nothing until it is assigned. Dispose
' releases the components container and then the base form, in that order.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Frm_ValidateGSTIN
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure MyBase.Dispose still runs when components.Dispose throws,
        ' so the window handle and child controls are released either way.
        Try
            ' disposing is False on the finalizer path, where other managed objects must not be
            ' touched. components stays Nothing when the form holds no non-visual components,
            ' which is why it is checked.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers attach through Handles clauses, and assigning a new control to one
    ''' of these fields moves those handlers to it. Friend makes the controls reachable from
    ''' anywhere in the same assembly.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_Single As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Multiple As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Details As System.Windows.Forms.RadioButton
    Friend WithEvents Grp_GSTIN As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_ShowStateCode As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_All_Assess_Type As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Select_Assess_Type As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Select_StateCode As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_All_StateCode As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_TemporaryID As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_TaxReturnPreparer As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_OtherNotofiedPersons As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_UnBodies As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_NonResidentForeigntaxpayers As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_TaxDeductor As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_TaxCollector As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_InputServiceDistributor As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Normal As System.Windows.Forms.CheckBox
    Friend WithEvents Cbo_StateCode As System.Windows.Forms.ComboBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Cbo_GSTINField As System.Windows.Forms.ComboBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Txt_GSTINValue As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Cbo_SelectColumn As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_Valid As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Invalid As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Both As System.Windows.Forms.RadioButton
    Friend WithEvents Btn_Help As System.Windows.Forms.Button
    Friend WithEvents Btn_OK As System.Windows.Forms.Button
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Lst_SelInputFld As System.Windows.Forms.CheckedListBox
    Friend WithEvents Chk_LstSelFldSelAll As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button
    Friend WithEvents Grp_ResultOption As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_ExcelSheet As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_ResultForm As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_TrimAndCleanColumns As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Dim at class level declares Private instance fields. Each new form starts with all three set
    ''' to Nothing, so any code that reads them must cope with Nothing until they are assigned.
    ''' </summary>
    Dim Org_ShtName As String = Nothing
    Dim Created_ShtName As String = Nothing

    Dim Cp As String = Nothing

    ''' <summary>
    ''' Any setup added to this constructor must come after InitializeComponent, since the control
    ''' fields are still Nothing before that call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
