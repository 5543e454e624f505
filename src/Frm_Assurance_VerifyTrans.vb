' Holds the controls and private fields of a Windows Form that imports Excel interop alongside
' both ADODB and OLE DB data access. The controls are declared WithEvents, so event handlers in
' the class can bind to them with Handles clauses, and Friend makes them reachable from anywhere
' in the assembly. The Dim fields are private to the class, so every member of one form instance
' reads and writes the same values without passing them as arguments. Those fields start as
' Nothing for strings and zero for integers, so a member that reads one before another member
' assigns it gets those defaults.
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel
Imports ADODB
Imports System.Data.OleDb
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Txt_EndingPeriod As System.Windows.Forms.TextBox
    Friend WithEvents Txt_StartingPeriod As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Control types carry the full System.Windows.Forms namespace because the bare Excel interop
    ''' import also brings names such as CheckBox, TextBox and ListBox into scope, which would
    ''' otherwise be ambiguous.
    ''' </summary>
    Friend WithEvents Chk_PrimaryGroup As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Parent As System.Windows.Forms.CheckBox
    Friend WithEvents lb_ArrangeSheets As System.Windows.Forms.ListBox
    Friend WithEvents Chk_StockItemsNotUsedDuringYear As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_StockItemsUsedCurrentYear As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_RelatedParty As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SummaryofBalances As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Acs_only_Cur_Year As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Acs_Withonly_Bal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Acs_NotUsed As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Acs_Squard_year As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Despite the Chk prefix this is a CheckedListBox, as is Chk_ListOfLedgers, so what the user
    ''' picked is read from its checked items rather than from a single Checked property.
    ''' </summary>
    Friend WithEvents Chk_SelectLedger As System.Windows.Forms.CheckedListBox
    Friend WithEvents DGV_DisplayExt As System.Windows.Forms.DataGridView
    Friend WithEvents Chk_InterBankTrans1 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Periodic_Payment As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Payable As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Receivables As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Additional4FixedAssets As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ListOfLedgers As System.Windows.Forms.CheckedListBox
    Friend WithEvents RTxt_XML As System.Windows.Forms.RichTextBox
    Friend WithEvents DGV_FixedAssets As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' A second pair of period text boxes, separate from Txt_StartingPeriod and Txt_EndingPeriod;
    ''' each pair keeps its own text.
    ''' </summary>
    Friend WithEvents Txt_StartingPeriod1 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_EndingPeriod1 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewParent As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrimaryGroup As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' A class-level Dim is Private, so these fields belong to one form instance and keep their
    ''' last assigned value for as long as that instance lives.
    ''' </summary>
    Dim LedName4FixedAssets As String
    Dim FixedAssetsShtName As String
    Dim Mon_YearEnd As String
    Dim msoffice As String
    Dim LedgerName2 As String
    Dim Act_ShtName As String
    Dim Deleted_ShtName1 As String
    ''' <summary>
    ''' Both counters start at zero for each new form instance and carry over between calls unless a
    ''' member resets them.
    ''' </summary>
    Dim LedgersCnt As Integer
    Dim OBCB_Status As String
    Dim StockItemTransactionCnt As Integer
    Dim TblName As String

    '''-----Declarations-----Creating Variables----
    Dim LedgerName1 As String
    Dim SheetFileName As String
    Dim Ledger As String
    Dim Validation As String
    Dim StartDate1 As String
    Dim EndDate1 As String
    Dim Mon_Year As String
    Dim Selected_StockItem As String
    Dim TotRowCnt As Integer
    Dim StockItemName As String

    ''' <summary>
    ''' These three fields, like those above, have no initial values, so CurrentSheetName and
    ''' Org_ShtName are Nothing and StartRowNumber is zero until assigned.
    ''' </summary>
    Dim CurrentSheetName As String
    Dim Org_ShtName As String
    Dim StartRowNumber As Integer
End Class
