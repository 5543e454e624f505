' Declares the controls and fields of a filter dialog that lets the user build up to eight
' conditions, each made from a field, a filter and a value combo box plus an And/Or radio pair.
' The dialog also has a group combo box with its own radio button, and OK, Cancel and Help
' buttons. The constructor builds the controls, and Dispose releases the component container when
' the form is closed or disposed.
Imports System.Threading.Thread

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Frm_DayBookFilter
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The condition controls are numbered 1 to 8, with each number having a CboField, CboFilter,
    ''' CboValue, OptAnd and OptOr. They are declared WithEvents so that handlers using Handles
    ''' clauses are wired to them automatically.
    ''' </summary>
    Friend WithEvents CboField3 As ComboBox
    Friend WithEvents CboValue3 As ComboBox
    Friend WithEvents OptAnd3 As RadioButton
    Friend WithEvents CboField7 As ComboBox
    Friend WithEvents CboFilter7 As ComboBox
    Friend WithEvents FlowLayoutPanel3 As FlowLayoutPanel
    Friend WithEvents CboFilter3 As ComboBox
    Friend WithEvents OptOr3 As RadioButton
    Friend WithEvents CboValue7 As ComboBox
    Friend WithEvents OptAnd7 As RadioButton
    Friend WithEvents OptAnd5 As RadioButton
    Friend WithEvents Panel3 As Panel
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents FlowLayoutPanel2 As FlowLayoutPanel
    Friend WithEvents CboField2 As ComboBox
    Friend WithEvents CboFilter2 As ComboBox
    Friend WithEvents CboValue2 As ComboBox
    Friend WithEvents OptAnd2 As RadioButton
    Friend WithEvents OptOr2 As RadioButton
    Friend WithEvents FlowLayoutPanel9 As FlowLayoutPanel
    Friend WithEvents FlowLayoutPanel4 As FlowLayoutPanel
    Friend WithEvents CboField4 As ComboBox
    Friend WithEvents CboFilter4 As ComboBox
    Friend WithEvents CboValue4 As ComboBox
    Friend WithEvents OptAnd4 As RadioButton
    Friend WithEvents OptOr4 As RadioButton
    Friend WithEvents FlowLayoutPanel8 As FlowLayoutPanel
    Friend WithEvents CboField8 As ComboBox
    Friend WithEvents CboFilter8 As ComboBox
    Friend WithEvents CboValue8 As ComboBox
    Friend WithEvents OptAnd8 As RadioButton
    Friend WithEvents OptOr8 As RadioButton
    Friend WithEvents FlowLayoutPanel5 As FlowLayoutPanel
    Friend WithEvents CboField5 As ComboBox
    Friend WithEvents CboFilter5 As ComboBox
    Friend WithEvents CboValue5 As ComboBox
    Friend WithEvents OptOr5 As RadioButton
    Friend WithEvents FlowLayoutPanel7 As FlowLayoutPanel
    Friend WithEvents OptOr7 As RadioButton
    Friend WithEvents FlowLayoutPanel6 As FlowLayoutPanel
    Friend WithEvents CboField6 As ComboBox
    Friend WithEvents CboFilter6 As ComboBox
    Friend WithEvents CboValue6 As ComboBox
    Friend WithEvents OptAnd6 As RadioButton
    Friend WithEvents OptOr6 As RadioButton
    Friend WithEvents buttonHelp As Button
    Friend WithEvents Panel1 As Panel
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents buttonCancel As Button
    Friend WithEvents buttonOK As Button
    Friend WithEvents Panel2 As Panel
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
    Friend WithEvents OptAnd1 As RadioButton
    Friend WithEvents FlowLayoutPanel10 As FlowLayoutPanel
    Friend WithEvents CboField1 As ComboBox
    Friend WithEvents CboFilter1 As ComboBox
    Friend WithEvents CboValue1 As ComboBox
    Friend WithEvents OptOr1 As RadioButton
    ''' <summary>
    ''' This group combo box and radio button sit apart from the eight numbered condition sets.
    ''' </summary>
    Friend WithEvents Cbo_Group As ComboBox
    Friend WithEvents Rb_CondGroup As RadioButton

    ''' <summary>
    ''' These three strings start as Nothing, so any code that reads them must allow for Nothing
    ''' until they are assigned.
    ''' </summary>
    Dim FinalFile_Path As String = Nothing
    Dim Ledger As String = Nothing
    Dim LedgerName As String = Nothing

    ''' <summary>
    ''' InitializeComponent has to run first, because every WithEvents control field stays Nothing
    ''' until it does.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base Form cleanup still runs even if disposing the component
        ' container throws.
        Try
            ' The container is disposed only on an explicit Dispose call, when disposing is True,
            ' and only if it was ever created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
