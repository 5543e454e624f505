' Partial Windows Forms class whose shown part only declares fields: a display grid, a set of
' text-box column objects, checkboxes, an ordering group with ascending and descending radio
' buttons and an order-by combo box, two date pickers with their labels, further radio options and
' a help button. It also keeps five String fields for state. The DesignerGenerated attribute marks
' the class as maintained by the Windows Forms Designer. Every control is declared Friend
' WithEvents, so event handlers in any part of the class can attach to it with Handles clauses.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_MultipleCompanyTB
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Friend WithEvents DataGridViewTextBoxColumn19 As DataGridViewTextBoxColumn
    ''' <summary>
    ''' Renaming or removing any WithEvents field breaks every Handles clause that names it, and
    ''' every reference from elsewhere in the assembly, since Friend opens it to the whole assembly.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn20 As DataGridViewTextBoxColumn
    ''' <summary>
    ''' DGV_Display is the only grid declared. A DataGridViewTextBoxColumn field shows nothing until
    ''' it is added to a grid's Columns collection.
    ''' </summary>
    Friend WithEvents DGV_Display As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn8 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As DataGridViewTextBoxColumn
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Column8 As DataGridViewTextBoxColumn
    Friend WithEvents Column9 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn21 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn22 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn23 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn24 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn25 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn26 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn27 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn28 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn29 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn30 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn31 As DataGridViewTextBoxColumn
    Friend WithEvents Chk_SelectAllInclude As CheckBox
    Friend WithEvents chk_consCount As CheckBox
    Friend WithEvents Grp_OrderBy As GroupBox
    Friend WithEvents GroupBox7 As GroupBox
    Friend WithEvents rb_Ascending As RadioButton
    Friend WithEvents rb_Descending As RadioButton
    Friend WithEvents GroupBox8 As GroupBox
    Friend WithEvents GroupBox9 As GroupBox
    Friend WithEvents Cbo_OrderBy As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Btn_QuickTip As Button
    Friend WithEvents GroupBox6 As GroupBox
    ''' <summary>
    ''' RadioButtons that share one parent container uncheck each other automatically, so the choice
    ''' depends on which container each one is placed in.
    ''' </summary>
    Friend WithEvents Rb_TallyGateway As RadioButton
    Friend WithEvents GroupBox10 As GroupBox
    Friend WithEvents Label7 As Label
    ''' <summary>
    ''' DateTimePicker.Value is a Date, so storing a picker's value in StartDate1 or EndDate1 needs
    ''' a conversion to text, and reading it back needs a parse in the same format.
    ''' </summary>
    Friend WithEvents Dtp_EndDate As DateTimePicker
    Friend WithEvents Dtp_StartDate As DateTimePicker
    Friend WithEvents Label8 As Label
    Friend WithEvents Rb_Custom As RadioButton
    Friend WithEvents Label9 As Label

    ''' <summary>
    ''' These two String fields also start as Nothing until assigned.
    ''' </summary>
    Dim gCFAllPriField As String
    Dim gCFAllSecFld As String
    Dim SheetFileName As String
    ''' <summary>
    ''' StartDate1 and EndDate1 are Strings, not Dates, so any date arithmetic or comparison needs
    ''' an explicit parse first. Until assigned, they hold Nothing.
    ''' </summary>
    Dim StartDate1 As String
    Dim EndDate1 As String
End Class
