Partial Class Frm_ServicesConvertData
    Inherits System.Windows.Forms.Form

    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents cb_TransType As System.Windows.Forms.ComboBox
    Friend WithEvents cb_BillDueDate As System.Windows.Forms.ComboBox
    Friend WithEvents cb_PurchaseInvoiceNo As System.Windows.Forms.ComboBox
    Friend WithEvents cb_PartyLedgerName As System.Windows.Forms.ComboBox
    Friend WithEvents cb_ValueDate As System.Windows.Forms.ComboBox
    Friend WithEvents cb_InstNo As System.Windows.Forms.ComboBox
    Friend WithEvents cb_EnteredBy As System.Windows.Forms.ComboBox
    Friend WithEvents cb_BuyerName As System.Windows.Forms.ComboBox
    Friend WithEvents chk_selectAllDr As System.Windows.Forms.CheckBox
    Friend WithEvents chk_SelectallMultipleCr As System.Windows.Forms.CheckBox
    Friend WithEvents Grp_Inventory As System.Windows.Forms.GroupBox
    Friend WithEvents cb_Godown As System.Windows.Forms.ComboBox
    Friend WithEvents cb_LedgerItem As System.Windows.Forms.ComboBox
    Friend WithEvents cb_Rate As System.Windows.Forms.ComboBox
    Friend WithEvents cb_Qty As System.Windows.Forms.ComboBox
    Friend WithEvents cb_UOM As System.Windows.Forms.ComboBox
    Friend WithEvents cb_ItemName As System.Windows.Forms.ComboBox
    Friend WithEvents chk_InventoriesDetails As System.Windows.Forms.CheckBox
    Friend WithEvents chk_BillWiseDetails As System.Windows.Forms.CheckBox
    Friend WithEvents chk_SelectCostCentres As System.Windows.Forms.CheckBox
    Friend WithEvents chk_RemoveUnwantedRows As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox16 As Windows.Forms.GroupBox
    Friend WithEvents GroupBox15 As Windows.Forms.GroupBox

End Class
