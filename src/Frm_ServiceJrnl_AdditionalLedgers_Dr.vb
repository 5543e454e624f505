' Declares the controls of a Windows Forms dialog as fields of a partial form class: labels, group
' boxes, Dr/Cr radio buttons, check boxes, combo boxes, text boxes and one DataGridView. Every
' field is declared WithEvents, so methods of this class can attach to the control's events
' through Handles clauses, and Friend, so any code in the same assembly can read or change these
' controls directly. The controls come in repeated sets, each with check boxes, combo boxes and a
' text box beside radio buttons, and the sets share a naming pattern.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Frm_ServiceJrnl_AdditionalLedgers_Dr
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Radio buttons clear each other automatically only when they have the same parent control, so
    ''' RB_Ledger1_Cr and RB_Ledger1_Dr act as a Dr/Cr choice only if both sit in one container,
    ''' such as GroupBox1.
    ''' </summary>
    Friend WithEvents RB_Ledger1_Cr As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Ledger1_Dr As System.Windows.Forms.RadioButton
    Friend WithEvents chk_GSTSalesasHeader As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents chk_GSTSalesOPtion As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cb_GSTSales As System.Windows.Forms.ComboBox
    Friend WithEvents txt_GSTSales As System.Windows.Forms.TextBox
    Friend WithEvents cb_CrAmt_AdLeg As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RB_Ledger2_Cr As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Ledger2_Dr As System.Windows.Forms.RadioButton
    Friend WithEvents chk_IGSTAsLedger As System.Windows.Forms.CheckBox
    Friend WithEvents cb_IGSTAmt_AdLeg As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents chk_IGSTOPtion As System.Windows.Forms.CheckBox
    Friend WithEvents cb_IGSTLedger As System.Windows.Forms.ComboBox
    Friend WithEvents txt_IGSTLedger As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' RB_Ledger5_Dr is declared without a Cr partner, so if it is the only radio button in its
    ''' container, clicking it a second time leaves it checked, and only code can clear it.
    ''' </summary>
    Friend WithEvents RB_Ledger5_Dr As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents RB_Ledger8_Cr As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Ledger8_Dr As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' The controls for sets 2 and 3 have the same kinds and parallel names, ending in 2 and 3, so
    ''' code that reads one set by name must be written again for the other.
    ''' </summary>
    Friend WithEvents Chk_LedgerNameAmt2 As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Chk_LedgerName2 As System.Windows.Forms.CheckBox
    Friend WithEvents Cbo_LedgerNameAmt2 As System.Windows.Forms.ComboBox
    Friend WithEvents Cbo_LedgerName2 As System.Windows.Forms.ComboBox
    Friend WithEvents Txt_LedgerName2 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents RB_Ledger9_Cr As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Ledger9_Dr As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_LedgerNameAmt3 As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Chk_LedgerName3 As System.Windows.Forms.CheckBox
    Friend WithEvents Cbo_LedgerNameAmt3 As System.Windows.Forms.ComboBox
    Friend WithEvents Cbo_LedgerName3 As System.Windows.Forms.ComboBox
    Friend WithEvents Txt_LedgerName3 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' These two declarations use short type names. They resolve only through an import of
    ''' System.Windows.Forms, so renaming or moving the namespace import breaks them.
    ''' </summary>
    Friend WithEvents dgv_MutlipleColumnsEntry As DataGridView
    Friend WithEvents Label21 As Label

End Class
