' Declares the controls and private state of a Windows Forms filter dialog. Its rows are built
' from field, filter and value combo boxes, date pickers and And/Or radio buttons, placed in flow
' and table layout panels. Besides the controls, it holds a level counter, five untyped arrays and
' twelve pairs of SQL text and OleDb data adapters.
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmAnaliticalFilter
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents lets Handles clauses bind to these controls, and assigning a new instance
    ''' to one of these fields moves those handlers to the new instance.
    ''' </summary>
    Friend WithEvents DTPicker3 As System.Windows.Forms.DateTimePicker
    ''' <summary>
    ''' Radio buttons uncheck each other only within the same parent container, so each OptAnd/OptOr
    ''' pair acts as a single choice only if no other radio buttons share its parent.
    ''' </summary>
    Friend WithEvents OptAnd3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptOr3 As System.Windows.Forms.RadioButton
    Friend WithEvents CboFilter1 As System.Windows.Forms.ComboBox
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents CboValue1 As System.Windows.Forms.ComboBox
    Friend WithEvents DTPicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents OptAnd1 As System.Windows.Forms.RadioButton
    Friend WithEvents OptOr1 As System.Windows.Forms.RadioButton
    Friend WithEvents FlowLayoutPanel11 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents CboField11 As System.Windows.Forms.ComboBox
    Friend WithEvents CboFilter11 As System.Windows.Forms.ComboBox
    Friend WithEvents CboValue11 As System.Windows.Forms.ComboBox
    Friend WithEvents DTPicker11 As System.Windows.Forms.DateTimePicker
    Friend WithEvents OptAnd11 As System.Windows.Forms.RadioButton
    Friend WithEvents OptOr11 As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FlowLayoutPanel2 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents CboField2 As System.Windows.Forms.ComboBox
    Friend WithEvents CboFilter2 As System.Windows.Forms.ComboBox
    Friend WithEvents CboValue2 As System.Windows.Forms.ComboBox
    Friend WithEvents DTPicker2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents OptAnd2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptOr2 As System.Windows.Forms.RadioButton
    Friend WithEvents FlowLayoutPanel10 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents CboField10 As System.Windows.Forms.ComboBox
    Friend WithEvents CboFilter10 As System.Windows.Forms.ComboBox
    Friend WithEvents CboValue10 As System.Windows.Forms.ComboBox
    Friend WithEvents DTPicker10 As System.Windows.Forms.DateTimePicker
    Friend WithEvents OptAnd10 As System.Windows.Forms.RadioButton
    Friend WithEvents OptOr10 As System.Windows.Forms.RadioButton
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Panel3 As Panel

    ''' <summary>
    ''' An Integer field starts at 0 until code assigns it.
    ''' </summary>
    Dim pAnalyticalFilterLvl As Integer

    ''' <summary>
    ''' A System.Array field can hold an array of any element type and rank, so reading an element
    ''' gives an Object that needs a cast or late binding.
    ''' </summary>
    Dim pNumList As System.Array
    Dim pCurList As System.Array
    Dim pDateList As System.Array
    Dim pDateFil As System.Array
    Dim pStrList As System.Array

    ''' <summary>
    ''' The SQL strings and OleDbDataAdapter fields come in pairs that share a suffix, from no
    ''' suffix up to 11. Every adapter starts as Nothing, so code that reads one must make sure it
    ''' has been created first.
    ''' </summary>
    Dim pzStrSQL As String
    Dim pzda As OleDbDataAdapter

    Dim pzStrSQL1 As String
    Dim pzda1 As OleDbDataAdapter

    Dim pzStrSQL2 As String
    Dim pzda2 As OleDbDataAdapter

    Dim pzStrSQL3 As String
    Dim pzda3 As OleDbDataAdapter

    Dim pzStrSQL4 As String
    Dim pzda4 As OleDbDataAdapter

    Dim pzStrSQL5 As String
    Dim pzda5 As OleDbDataAdapter

    Dim pzStrSQL6 As String
    Dim pzda6 As OleDbDataAdapter

    Dim pzStrSQL7 As String
    Dim pzda7 As OleDbDataAdapter

    Dim pzStrSQL8 As String
    Dim pzda8 As OleDbDataAdapter

    Dim pzStrSQL9 As String
    Dim pzda9 As OleDbDataAdapter

    Dim pzStrSQL10 As String
    Dim pzda10 As OleDbDataAdapter

    Dim pzStrSQL11 As String
    Dim pzda11 As OleDbDataAdapter
End Class
