<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form
    Dim Quote As String = Chr(34)
    Dim Curr_Symbol As String = "₹"

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each WithEvents field lets event handlers be attached with a Handles clause, and assigning a
    ''' new control to the field moves those handlers from the old control to the new one. Friend
    ''' access makes every control field visible to all code in the same assembly, not only to this
    ''' form.
    ''' </summary>
    Friend WithEvents Column35 As DataGridViewTextBoxColumn
    Friend WithEvents Column37 As DataGridViewTextBoxColumn
    Friend WithEvents Column38 As DataGridViewTextBoxColumn
    Friend WithEvents Column39 As DataGridViewTextBoxColumn
    Friend WithEvents Column40 As DataGridViewTextBoxColumn
    Friend WithEvents Column41 As DataGridViewTextBoxColumn
    Friend WithEvents Column42 As DataGridViewTextBoxColumn
    Friend WithEvents Column43 As DataGridViewTextBoxColumn
    Friend WithEvents Column44 As DataGridViewTextBoxColumn
    Friend WithEvents Column45 As DataGridViewTextBoxColumn
    Friend WithEvents Column46 As DataGridViewTextBoxColumn
    Friend WithEvents Column47 As DataGridViewTextBoxColumn
    Friend WithEvents Column48 As DataGridViewTextBoxColumn
    Friend WithEvents Column49 As DataGridViewTextBoxColumn
    Friend WithEvents Column50 As DataGridViewTextBoxColumn
    Friend WithEvents Column51 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn54 As DataGridViewTextBoxColumn
    Friend WithEvents Column75 As DataGridViewTextBoxColumn
    Friend WithEvents Column77 As DataGridViewTextBoxColumn
    Friend WithEvents Column82 As DataGridViewTextBoxColumn
    Friend WithEvents Column83 As DataGridViewTextBoxColumn
    Friend WithEvents Column84 As DataGridViewTextBoxColumn
    ''' <summary>
    ''' CheckedChanged fires on every change to Checked, whether the user clicks or code sets the
    ''' property, so handlers on this box also run when other code toggles it.
    ''' </summary>
    Friend WithEvents Chk_Parent As CheckBox
    Friend WithEvents Column36 As DataGridViewTextBoxColumn
    Friend WithEvents Column34 As DataGridViewTextBoxColumn
    ''' <summary>
    ''' Windows Forms RadioButtons that share a parent container clear each other automatically. One
    ''' switch therefore raises CheckedChanged twice: once on the button being cleared and once on
    ''' the button being set. A handler should test Checked before acting.
    ''' </summary>
    Friend WithEvents Rb_TallyGateway As RadioButton
    Friend WithEvents Rb_Custom As RadioButton
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label1 As Label
    ''' <summary>
    ''' TextBox.Text is always a String, so any use of this value as a year or date has to parse it
    ''' first.
    ''' </summary>
    Friend WithEvents Txt_YearBegin As TextBox
    Friend WithEvents Chk_IndexSheet As CheckBox
    Friend WithEvents Column9 As DataGridViewTextBoxColumn
    ''' <summary>
    ''' When AllowUserToAddRows is left True, Rows.Count includes the blank row kept for new
    ''' entries. A grid holding 10 data rows then reports 11, so loops over rows must stop one short
    ''' or skip the row whose IsNewRow is True.
    ''' </summary>
    Friend WithEvents DGV_ListOfLedgers As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn42 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn43 As DataGridViewTextBoxColumn
    Friend WithEvents Column32 As DataGridViewTextBoxColumn
    Friend WithEvents Column33 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn53 As DataGridViewTextBoxColumn
    ''' <summary>
    ''' A DataGridView's cells hold Object values, so a numeric or text read from a cell needs a
    ''' conversion. An empty cell gives Nothing or DBNull, depending on whether the grid is bound.
    ''' </summary>
    Friend WithEvents Dgv_NoRecordLedger As DataGridView
    ''' <summary>
    ''' SetError on a control shows this provider's icon and message beside that control, and
    ''' SetError with an empty message removes it. One provider can mark several controls at the
    ''' same time.
    ''' </summary>
    Friend WithEvents ErrorProvider1 As ErrorProvider
    Friend WithEvents DGV_DisplayExt As DataGridView
    Friend WithEvents Txt_StartingPeriod1 As TextBox
    Friend WithEvents Grp_Verf_Chrt_AC As GroupBox
    ''' <summary>
    ''' RichTextBox.Text returns the plain text without formatting, while Rtf returns the formatted
    ''' markup, so text-based processing should read Text.
    ''' </summary>
    Friend WithEvents RTxt_XML As RichTextBox
    Friend WithEvents Chk_PrimaryGroup As CheckBox
    ''' <summary>
    ''' ItemCheck fires before an item's check state changes, so a handler reading CheckedItems
    ''' there still sees the old state and has to use e.NewValue instead. While CheckOnClick is
    ''' False, the first click only selects an item and a second click checks it.
    ''' </summary>
    Friend WithEvents Chk_SelectLedger As CheckedListBox
    Friend WithEvents Chk_ListOfLedgers As CheckedListBox
    Friend WithEvents Txt_EndingPeriod1 As TextBox
    Friend WithEvents Btn_QuickTip As Button
    ''' <summary>
    ''' The order of Items is the order the user sees. Moving an entry means removing it and
    ''' inserting it at the new index. Changing Items inside a For Each over Items throws
    ''' InvalidOperationException.
    ''' </summary>
    Friend WithEvents lb_ArrangeSheets As ListBox
    Friend WithEvents Btn_Help As Button
    Friend WithEvents Btn_Cancel As Button
    ''' <summary>
    ''' Clicking a Button raises Click. The button closes the form on its own only when its
    ''' DialogResult property is set to something other than None.
    ''' </summary>
    Friend WithEvents Btn_OK As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents DGV_Display As DataGridView
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Column5 As DataGridViewTextBoxColumn
    Friend WithEvents Column6 As DataGridViewTextBoxColumn
    ''' <summary>
    ''' Setting Checked on other check boxes from a handler raises their own CheckedChanged events
    ''' in turn. A select-all box that updates many boxes therefore runs each of their handlers once
    ''' per change.
    ''' </summary>
    Friend WithEvents Chk_SelectAll As CheckBox
    ''' <summary>
    ''' Each report check box keeps its own Checked state, so code that builds the list of chosen
    ''' reports has to read every box separately.
    ''' </summary>
    Friend WithEvents Chk_MonthwiseSalesAsPerSalesType As CheckBox
    Friend WithEvents Chk_AdvancesToStaff As CheckBox
    Friend WithEvents Chk_PendingAdvances As CheckBox
    Friend WithEvents DataGridViewTextBoxColumn46 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn47 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn48 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn20 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn21 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn22 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn23 As DataGridViewTextBoxColumn
    Friend WithEvents TransCr As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn24 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents Col_Date As DataGridViewTextBoxColumn
    Friend WithEvents Col_LedgerName As DataGridViewTextBoxColumn
    Friend WithEvents Col_VchType As DataGridViewTextBoxColumn
    Friend WithEvents Deletion As DataGridViewTextBoxColumn
    Friend WithEvents ClBal As DataGridViewTextBoxColumn
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As DataGridViewTextBoxColumn
    ''' <summary>
    ''' Calling Rows.Clear before refilling prevents rows from an earlier run from staying under new
    ''' ones.
    ''' </summary>
    Friend WithEvents DGV_DailyBreakUp As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn74 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn75 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn76 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn77 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn78 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn36 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn37 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn38 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn39 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn40 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn41 As DataGridViewTextBoxColumn
    Friend WithEvents DisplayExtParent As DataGridViewTextBoxColumn
    Friend WithEvents PrimaryGroup As DataGridViewTextBoxColumn

    ''' <summary>
    ''' String fields start as Nothing. In Visual Basic, comparing with = treats Nothing and an
    ''' empty String as equal, but calling an instance method such as Trim or Length on Nothing
    ''' throws.
    ''' </summary>
    Dim Org_ShtName As String
    Dim LedgerNameContainsGST As String
    ''' <summary>
    ''' Held as text, so arithmetic needs a conversion first. Converting text that is not numeric
    ''' with CDbl or CDec throws InvalidCastException.
    ''' </summary>
    Dim OpBalance As String

    Dim Selected_Item As String
    Dim SelectedLedgerName As String
    Dim Validation As String

    Dim TblName As String

    Dim msoffice As String
    Dim Org_Ledger As String

    Dim CurrentSheetName As String
    Dim Act_ShtName As String
    Dim SheetFileName As String
    Dim Org_SheetName As String
    Dim Deleted_ShtName As String
    Dim Deleted_ShtName1 As String

    ''' <summary>
    ''' Dates kept as String carry no calendar meaning. Comparing them with &lt; or &gt; compares
    ''' characters, and turning them into dates needs a parse whose day and month order matches the
    ''' text.
    ''' </summary>
    Dim StartDate1 As String
    Dim EndDate1 As String

    ''' <summary>
    ''' These two Strings start as Nothing, like the other String fields, until code assigns them.
    ''' </summary>
    Dim Mon_Year As String
    Dim Mon_YearEnd As String
End Class
