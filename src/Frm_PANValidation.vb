' Declares part of a Windows Forms form: the designer's component container, the check boxes,
' radio buttons, group boxes, labels and buttons it exposes with WithEvents, and form-level String
' and Integer fields that keep their values between event handlers for as long as the form
' instance lives.
Imports System.ComponentModel
Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_PANValidation
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents lets any code in the same assembly reach these controls and lets the class
    ''' handle their events through Handles clauses; assigning a different control to one of these
    ''' fields moves those handlers to the new control.
    ''' </summary>
    Friend WithEvents Chk_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_IncludeAll As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_AssessType As System.Windows.Forms.CheckBox
    Friend WithEvents Rb_Select_StateCode As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_All_StateCode As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Select_Assess_Type As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_All_Assess_Type As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_ShowStateCode As System.Windows.Forms.CheckBox
    Friend WithEvents Btn_ViewPattern As System.Windows.Forms.Button
    Friend WithEvents Grp_ResultOption As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_ExcelSheet As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_ResultForm As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button

    ''' <summary>
    ''' Dim at class level makes these Private instance fields; each String starts as Nothing and
    ''' each Integer as zero until something assigns it.
    ''' </summary>
    Dim CheckedItem As Integer
    Dim FourthValidation As String
    Dim StateValidation As String
    Dim DecValidation As String
    Dim Valid As String
    Dim Valid1 As String
    Dim Valid2 As String
    Dim FstValidation As String
    Dim SecValidation As String
    Dim PANValidation As String
    Dim ChkColName As String
    Dim AssesseeType As String
    Dim k As Integer
    Dim sMsg As String
    Dim pan As String
    ''' <summary>
    ''' Fst_Valid and PAN_Valid through PAN_Valid21 are separate String fields rather than an array,
    ''' so each one must be read or written by its own name and cannot be looped over by index.
    ''' </summary>
    Dim Fst_Valid As String
    Dim PAN_Valid As String
    Dim PAN_Valid1 As String
    Dim PAN_Valid2 As String
    Dim PAN_Valid3 As String
    Dim PAN_Valid4 As String
    Dim PAN_Valid5 As String
    Dim PAN_Valid6 As String
    Dim PAN_Valid7 As String
    Dim PAN_Valid8 As String
    Dim PAN_Valid9 As String
    Dim PAN_Valid10 As String
    Dim PAN_Valid11 As String
    Dim PAN_Valid12 As String
    Dim PAN_Valid13 As String
    Dim PAN_Valid14 As String
    Dim PAN_Valid15 As String
    Dim PAN_Valid16 As String
    Dim PAN_Valid17 As String
    Dim PAN_Valid18 As String
    Dim PAN_Valid19 As String
    Dim PAN_Valid20 As String
    Dim PAN_Valid21 As String
    Dim Cp As String
End Class
