Partial Class Frm_ServicesConvertData
    Inherits System.Windows.Forms.Form

    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cb_vchType As System.Windows.Forms.ComboBox
    Friend WithEvents txt_VchType As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btn_saveConfiguration As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents cb_selectConfigSettings As System.Windows.Forms.ComboBox
    Friend WithEvents cb_Narration As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Grp_BillWise As System.Windows.Forms.GroupBox
    Friend WithEvents cb_CreditPeriod As System.Windows.Forms.ComboBox
    Friend WithEvents cb_BWCredit As System.Windows.Forms.ComboBox
    Friend WithEvents cb_RefName As System.Windows.Forms.ComboBox
    Friend WithEvents cb_BWDebit As System.Windows.Forms.ComboBox
    Friend WithEvents cb_BillType As System.Windows.Forms.ComboBox
    Friend WithEvents Grp_CostCentres As System.Windows.Forms.GroupBox
    Friend WithEvents cb_CCCredit As System.Windows.Forms.ComboBox
    Friend WithEvents cb_CostCentre As System.Windows.Forms.ComboBox
    Friend WithEvents cb_CCDebit As System.Windows.Forms.ComboBox
    Friend WithEvents cb_Category As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents cb_PlaceOfSupply As System.Windows.Forms.ComboBox
    Friend WithEvents cb_Address1 As System.Windows.Forms.ComboBox
    Friend WithEvents cb_Country As System.Windows.Forms.ComboBox
    Friend WithEvents cb_StateName As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents cb_CSTNo As System.Windows.Forms.ComboBox
    Friend WithEvents cb_GSTRegType As System.Windows.Forms.ComboBox
    Friend WithEvents cb_Pan As System.Windows.Forms.ComboBox
    Friend WithEvents cb_GSTIN As System.Windows.Forms.ComboBox
    Friend WithEvents cb_VatTinNo As System.Windows.Forms.ComboBox
End Class
