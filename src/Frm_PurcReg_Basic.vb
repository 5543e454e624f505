' Declares, as one part of a partial Windows Forms class, the form's grid and its columns, the
' display-option check boxes and radio buttons, the period group and the financial-year text box.
' It also declares private text and number fields and one shared Excel application reference. It
' contains no methods, so each field here keeps its type's default (Nothing or zero) until other
' code of the class assigns it.
Option Explicit On

Imports System.IO.StringReader
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports iTextSharp.text.pdf

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Frm_PurcReg_Basic
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents lets any code in the same assembly reach these controls and lets handlers
    ''' bind to them through Handles clauses; assigning a new object to such a field moves those
    ''' handlers to the new object.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn43 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn53 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn54 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_DisplayMonthWise As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn21 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Each check box keeps its own Checked state, so any combination of these options can be on at
    ''' once.
    ''' </summary>
    Friend WithEvents Chk_MW_Narration As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_MW_PartyGSTIN As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_MW_PlaceofSupply As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_MW_GSTRegType As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_MW_StateName As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_MW_PartyLedgerName As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_MW_Trans_Parent As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_MW_Trans_PriGrp As System.Windows.Forms.CheckBox
    Friend WithEvents Grp_DisplayOptions As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Whether these two radio buttons exclude each other depends on their sharing a parent
    ''' container in the designer layout.
    ''' </summary>
    Friend WithEvents Rb_MW_Details As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_MW_Summary As System.Windows.Forms.RadioButton
    Friend WithEvents Grp_Period As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Txt_FinYear As System.Windows.Forms.TextBox

    ''' <summary>
    ''' A plain Dim at class level makes these fields Private to the form, shared by all its methods
    ''' within one instance but separate for each instance.
    ''' </summary>
    Dim Ledger As String
    Dim SelectedLedgerNames As String
    Dim MonthName As String
    Dim MonEndYear As Integer
    Dim Month_StartDate As String
    Dim Month_EndDate As String
    Dim Mon_Year As String
    Dim msoffice As String
    Dim LedgersListName As String
    Dim TrendLine_SheetName As String
    Dim filename As String
    Dim FinalFile_Path As String
    Dim StartDate1 As String
    Dim EndDate1 As String
    Dim GroupByFld As String
    ''' <summary>
    ''' Lacking an As clause, CntValue takes the type Object, so it can hold a value of any type.
    ''' </summary>
    Dim CntValue
    Dim column As Integer
    Dim MinusCol As Integer
    Dim OtherCol As Integer
    Dim debitCol As String
    Dim creditCol As String
    Dim totalCol As Integer
    ''' <summary>
    ''' row is a Long, unlike the Integer column counters, so it can exceed 2,147,483,647.
    ''' </summary>
    Dim row As Long
    Dim d_n As Integer
    Dim c_n As Integer
    Dim FldName As String

    ''' <summary>
    ''' Shared gives the whole type one Excel Application reference, so every open instance of this
    ''' form sees the same object; it stays Nothing until assigned.
    ''' </summary>
    Public Shared xlApp As Microsoft.Office.Interop.Excel.Application

End Class
