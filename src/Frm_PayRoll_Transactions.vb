' Holds a Windows form's controls and its per-instance working state, and manages their lifetime.
' The constructor builds the controls. Dispose releases the component container before the base
' form cleans up. The controls include a date picker, two check boxes, a grid with eight text
' columns, and a pair of radio buttons in a group box.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_PayRoll_Transactions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes the base cleanup run even if disposing the container throws.
        Try
            ' The container is released only on explicit disposal, when disposing is True. The
            ' Nothing check covers a form whose container was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs in every case, so the form's own resources are released whether or not a
            ' container existed.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers declared with Handles attach to these controls.
    ''' </summary>
    Friend WithEvents Ext_EndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Chk_Ext_PriGrp As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Ext_Parent As System.Windows.Forms.CheckBox
    Friend WithEvents DGV_DisplayExt As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn36 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn37 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn38 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn39 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn40 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn41 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn53 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn54 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Radio buttons in the same group box uncheck each other, so at most one of the two is
    ''' selected.
    ''' </summary>
    Friend WithEvents Grp_SelectOptions As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_DefaultOptions As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_SelectedOptions As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' Dim at class level declares Private fields, and each form instance gets its own copy.
    ''' </summary>
    Dim msoffice As String = Nothing
    Dim RCnt As Integer = 0
    Dim LedgersListName As String = Nothing
    Dim TrendLine_SheetName As String = Nothing
    Dim SheetFileName As String = Nothing
    Dim Ledger As String = Nothing
    ''' <summary>
    ''' Collections created here are never Nothing unless they are reassigned later.
    ''' </summary>
    Dim GrpSel As ArrayList = New ArrayList
    Dim LedSel As ArrayList = New ArrayList
    Dim ConSel As ArrayList = New ArrayList
    Dim Tr_Bal As String = Nothing
    Dim Tr_Led As String = Nothing
    Dim ContainsLedger As String = Nothing
    Dim lst As List(Of String) = New List(Of String)()
    Dim MySource As AutoCompleteStringCollection = New AutoCompleteStringCollection()
    Dim lst1 As List(Of String) = New List(Of String)()
    Dim MySource1 As AutoCompleteStringCollection = New AutoCompleteStringCollection()
    Dim lst2 As List(Of String) = New List(Of String)()
    Dim MySource2 As AutoCompleteStringCollection = New AutoCompleteStringCollection()
    Dim filename As String = Nothing
    Dim FinalFile_Path As String = Nothing
    ''' <summary>
    ''' The table starts with no columns or rows.
    ''' </summary>
    Dim XML_DataTable As New DataTable()
    Dim CrushTally As String = Nothing
    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing
    Dim Mon_Year As String = Nothing
    Dim EduMode As String = Nothing
    Dim GroupByFld As String = Nothing

    'Advance Function Execution
    Dim Ary_Cond As ArrayList = New ArrayList()
    Dim Ary_Cond1 As ArrayList = New ArrayList()
    Dim Ary_Count As ArrayList = New ArrayList()
    Dim Ary_Sum As ArrayList = New ArrayList()
    Dim Ary_Avg As ArrayList = New ArrayList()
    Dim Ary_Min As ArrayList = New ArrayList()
    Dim Ary_Max As ArrayList = New ArrayList()
    Dim column As Integer
    Dim MinusCol As Integer
    Dim OtherCol As Integer
    Dim debitCol As String = Nothing
    Dim creditCol As String = Nothing
    ''' <summary>
    ''' Assigning Nothing to an Integer yields 0, so totalCol starts at 0, as column, MinusCol and
    ''' OtherCol do by default.
    ''' </summary>
    Dim totalCol As Integer = Nothing
    Dim row As Long
    Dim d_n As Integer
    Dim c_n As Integer
    Dim FldName As String = Nothing

    ''' <summary>
    ''' Field initializers run before this body, so every collection above already exists when
    ''' InitializeComponent builds the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
