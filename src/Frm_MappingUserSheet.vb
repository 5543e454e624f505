' Declares the controls of a Windows Forms form as Friend WithEvents fields, which lets event
' handlers elsewhere in the partial class attach through Handles clauses. Most fields are combo
' boxes, each paired with a caption label, alongside radio buttons, check boxes, panels, group
' boxes and buttons. Two private collections of strings complete the shared state.
Imports Microsoft.Win32.TaskScheduler
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_MappingUserSheet
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Reassigning any WithEvents field detaches Handles-bound handlers from the old control and
    ''' attaches them to the new one, so replacing a control at runtime keeps its handlers.
    ''' </summary>
    Friend WithEvents cb_UOM As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cb_ItemName As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cb_LedgerName As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cb_VchNumber As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cb_VchType As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cb_SelectDate As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PAnel_SPlitBY As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    ''' <summary>
    ''' Radio buttons that share a parent container are mutually exclusive, so checking one
    ''' automatically clears the others in that container.
    ''' </summary>
    Friend WithEvents rb_NegativeSign As System.Windows.Forms.RadioButton
    Friend WithEvents rb_DRCR As System.Windows.Forms.RadioButton
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' These three radio buttons follow the same exclusive-selection rule; which of them are
    ''' exclusive depends on the parent each control is given.
    ''' </summary>
    Friend WithEvents rb_Multiple As System.Windows.Forms.RadioButton
    Friend WithEvents rb_DRCRLedger As System.Windows.Forms.RadioButton
    Friend WithEvents rb_SingleLedger As System.Windows.Forms.RadioButton
    Friend WithEvents cb_DebitLedger As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_SecondLedgerName As System.Windows.Forms.Label
    Friend WithEvents Panel_SingleLedger As System.Windows.Forms.Panel
    Friend WithEvents Panel_DRCRLedger As System.Windows.Forms.Panel
    Friend WithEvents cb_CRLedger As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Grp_DRCRLEdgerAmount As System.Windows.Forms.GroupBox
    Friend WithEvents cb_DRCRLedgerAmount As System.Windows.Forms.ComboBox
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents Panel_MultipleLedgers As System.Windows.Forms.Panel
    Friend WithEvents cb_PartyLedgerName As System.Windows.Forms.ComboBox
    Friend WithEvents Label53 As System.Windows.Forms.Label
    ''' <summary>
    ''' A CheckedListBox allows any number of entries to be checked at once, and its CheckedItems
    ''' collection returns them in list order.
    ''' </summary>
    Friend WithEvents chkl_OtherLedgers As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents cb_Address2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents cb_Address3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents btn_SaveConfiguration As System.Windows.Forms.Button
    Friend WithEvents cb_Godown As System.Windows.Forms.ComboBox
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents cb_SelectConfigSettings As System.Windows.Forms.ComboBox
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents txt_companyName As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    ''' <summary>
    ''' Check boxes toggle independently of each other and of the radio buttons above.
    ''' </summary>
    Friend WithEvents Chk_ISOptional As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Dr_Amt_as_CC_DR As System.Windows.Forms.CheckBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents cb_VoucherNarration As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Private list shared by every member of the partial class; it starts empty when the form is
    ''' constructed.
    ''' </summary>
    Private lst1 As New List(Of String)
    ''' <summary>
    ''' An AutoCompleteStringCollection can be assigned as the AutoCompleteCustomSource of a TextBox
    ''' or ComboBox to supply suggestions while the user types.
    ''' </summary>
    Dim MySource1 As New AutoCompleteStringCollection
End Class
