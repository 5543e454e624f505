' Declares the controls and form-level state for a Windows Forms form, as the designer-generated
' half of a partial class. Every control and grid column is declared Friend WithEvents, so
' handlers in any part of the class can attach to its events with Handles clauses, and other code
' in the same assembly can reach it. The plain Dim fields are private instance fields that keep
' their values between event handlers for the life of one form instance.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_MonthlySummaries
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each grid column has its own member, so code can address a column by name rather than by
    ''' position in its grid.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn44 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn35 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn45 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn46 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn47 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn48 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn49 As DataGridViewTextBoxColumn
    ''' <summary>
    ''' A TextBox holds its content as a String, so any period typed here must be parsed before it
    ''' can be used as a number or date.
    ''' </summary>
    Friend WithEvents Txt_StartingPeriod As TextBox
    Friend WithEvents Chlb_EM_Ledgers As CheckedListBox
    Friend WithEvents DGV_ExtractMonthly As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn98 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn99 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn100 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn101 As DataGridViewTextBoxColumn
    Friend WithEvents Perc_Credit As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn102 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn103 As DataGridViewTextBoxColumn
    Friend WithEvents Dgv_TBLedgersWithGroups As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents Column4 As DataGridViewTextBoxColumn
    Friend WithEvents Column10 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As DataGridViewTextBoxColumn
    Friend WithEvents Column11 As DataGridViewTextBoxColumn
    Friend WithEvents Column8 As DataGridViewTextBoxColumn
    Friend WithEvents Column9 As DataGridViewTextBoxColumn
    ''' <summary>
    ''' The two date pickers inside this group are independent controls, and nothing declared here
    ''' forces the start date to come before the end date.
    ''' </summary>
    Friend WithEvents Grp_CustomPeriod As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Dtp_EndDate As DateTimePicker
    Friend WithEvents Dtp_StartDate As DateTimePicker
    Friend WithEvents Label6 As Label
    Friend WithEvents Chk_SelectLedger As CheckedListBox
    Friend WithEvents lb_ArrangeSheets As ListBox
    Friend WithEvents DGV_LedVch_Summary1 As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn28 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn30 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn29 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn31 As DataGridViewTextBoxColumn
    Friend WithEvents Column7 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn32 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn33 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents Label2 As Label
    Friend WithEvents RTxt_XML1 As RichTextBox
    ''' <summary>
    ''' Radio buttons that share a parent container are mutually exclusive in Windows Forms, so
    ''' checking one clears the other.
    ''' </summary>
    Friend WithEvents Rb_TallyGateway As RadioButton
    Friend WithEvents Chk_SelectLedger1 As CheckedListBox
    Friend WithEvents Rb_Custom As RadioButton
    Friend WithEvents DGV_Display As DataGridView
    Friend WithEvents Col_Date As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents VchType As DataGridViewTextBoxColumn
    Friend WithEvents VchNo As DataGridViewTextBoxColumn
    Friend WithEvents Column5 As DataGridViewTextBoxColumn
    Friend WithEvents Column6 As DataGridViewTextBoxColumn

    ''' <summary>
    ''' Dim at class level makes a private field that every method of the form shares, and a String
    ''' field is Nothing until something assigns it.
    ''' </summary>
    Dim InvTrans_ShtName As String
    ''' <summary>
    ''' When one As clause follows several names in a Dim, every name takes that type, so both of
    ''' these are String; the same holds for the other multi-name lines below.
    ''' </summary>
    Dim ShtName2Delete_All, ShtName2Delete_Exp As String
    Dim MonthlyColumnarAllLedgerShtName As String
    Dim MonthlyColumnarExpLedgerShtName As String
    Dim Sht2Delete As String
    Dim SelectedLedgerName, Validation As String
    Dim TblName As String
    Dim Selected_Item As String
    Dim OpBalance As String
    Dim Ledger As String
    Dim LedgerName As String
    Dim LedgerVchSummary_Del, LedgerVchSummary As String
    Dim Act_ShtName, SheetFileName As String
    Dim Org_SheetName As String
    Dim Deleted_ShtName, Deleted_ShtName1 As String
    ''' <summary>
    ''' An Integer field starts at 0 for each new form instance.
    ''' </summary>
    Dim LedgersCnt As Integer
    ''' <summary>
    ''' These dates are kept as text, so comparing them compares characters, not calendar order,
    ''' unless they are converted first.
    ''' </summary>
    Dim StartDate1, EndDate1 As String
    Dim Mon_Year As String
End Class
