Namespace My.Resources
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '<summary>
        '  Returns the cached ResourceManager instance used by this class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("T_CAAT.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '<summary>
        '  Overrides the current thread's CurrentUICulture property for all
        '  resource lookups using this strongly typed resource class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend ReadOnly Property AboutUs() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("AboutUs", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ActivitiesLog() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ActivitiesLog", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Add() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Add", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property addons32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("addons32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property AI_Powered_Tally_Report() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("AI-Powered Tally Report", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property AllVouchers() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("AllVouchers", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ATP_Analyse() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ATP_Analyse", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ATP_Payroll() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ATP_Payroll", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ATPScheduler() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ATPScheduler", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Audit() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Audit", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Auto_TCAAT_Release_Notes() As String
            Get
                Return ResourceManager.GetString("Auto_TCAAT_Release_Notes", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Auto_TCAATPro_AccountingMenu() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Auto_TCAATPro_AccountingMenu", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Auto_TCAATPro_CostCentreMenu() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Auto_TCAATPro_CostCentreMenu", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Auto_TCAATPro_FunctionsMenu() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Auto_TCAATPro_FunctionsMenu", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Auto_TCAATPro_InventoryMenu() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Auto_TCAATPro_InventoryMenu", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Auto_TCAATPro_MasterMenu() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Auto_TCAATPro_MasterMenu", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Auto_TCAATPro_ProfileMenu() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Auto_TCAATPro_ProfileMenu", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Auto_TCAATPro_RegistersMenu() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Auto_TCAATPro_RegistersMenu", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Auto_TCAATPro_Release_Notes() As String
            Get
                Return ResourceManager.GetString("Auto_TCAATPro_Release_Notes", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Auto_TCAATPro_ReportsMenu() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Auto_TCAATPro_ReportsMenu", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Auto_TCAATPro_TransactionsMenu() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Auto_TCAATPro_TransactionsMenu", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property BankStatement_DebitAndCreditAmountColumn() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("BankStatement_DebitAndCreditAmountColumn", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property BankStatement_DebitAndCreditAmountColumn_ReadytoFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("BankStatement_DebitAndCreditAmountColumn_ReadytoFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property BankStatement_DebitAndCreditAmountMultiple() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("BankStatement_DebitAndCreditAmountMultiple", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property BankStatement_DebitAndCreditAmountMultiple_ReadytoFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("BankStatement_DebitAndCreditAmountMultiple_ReadytoFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property BankStatement_SingleAmountColumn() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("BankStatement_SingleAmountColumn", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property BankStatement_SingleAmountColumn_ReadytoFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("BankStatement_SingleAmountColumn_ReadytoFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property BillWiseTransactions() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BillWiseTransactions", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property BreakUps() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BreakUps", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ByModule() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ByModule", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ByPanel() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ByPanel", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property CashAndBank() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CashAndBank", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Category() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Category", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property CategorySummary() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CategorySummary", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Checklist_for_TCAAT() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Checklist_for_TCAAT", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Classification() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Classification", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ClearFiler_Nav() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ClearFiler_Nav", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ClosingLedgerBalances() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ClosingLedgerBalances", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property CompanyInformation() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CompanyInformation", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Configuration() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Configuration", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ConnectionCheck() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ConnectionCheck", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Consolidate() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Consolidate", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ContactUs() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ContactUs", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Contra() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Contra", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Copy_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Copy_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property CostCentre() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CostCentre", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property CreditNote() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CreditNote", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property CrossTab() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CrossTab", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property DailyBreakUps() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DailyBreakUps", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property DayBook() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DayBook", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Debit_Credit_in_Single_Rows() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Debit_Credit_in_Single_Rows", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Debit_Credit_in_Single_Rows_ReadytoFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Debit_Credit_in_Single_Rows_ReadytoFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property DebitNote() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DebitNote", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property DebtorFollowUp() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DebtorFollowUp", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Delete() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Delete", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accouning_CostCentres_Masters_Update_Empty_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accouning_CostCentres_Masters_Update_Empty_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accouning_CostCentres_Masters_Update_SampleData() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accouning_CostCentres_Masters_Update_SampleData", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_BillWise_Masters_Empty_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_BillWise_Masters_Empty_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_BillWise_Masters_Sample_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_BillWise_Masters_Sample_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_BillWise_Vouchers_Empty_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_BillWise_Vouchers_Empty_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_BillWise_Vouchers_Sample_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_BillWise_Vouchers_Sample_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_CostCentre_BillWise_Masters_Empty_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_CostCentre_BillWise_Masters_Empty_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_CostCentre_BillWise_Masters_Sample_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_CostCentre_BillWise_Masters_Sample_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_CostCentre_BillWise_Vouchers_Empty_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_CostCentre_BillWise_Vouchers_Empty_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_CostCentre_BillWise_Vouchers_Sample_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_CostCentre_BillWise_Vouchers_Sample_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_CostCentre_Masters_Empty_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_CostCentre_Masters_Empty_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_CostCentre_Masters_Sample_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_CostCentre_Masters_Sample_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_CostCentre_Vouchers_Empty_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_CostCentre_Vouchers_Empty_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_CostCentre_Vouchers_Sample_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_CostCentre_Vouchers_Sample_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_CostCentres_Masters_Update_Empty_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_CostCentres_Masters_Update_Empty_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_CostCentres_Masters_Update_SampleData() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_CostCentres_Masters_Update_SampleData", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_DeleteStockItems() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_DeleteStockItems", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_DeleteStockItems_ReadyToFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_DeleteStockItems_ReadyToFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_Masters_DeleteLedgers() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_Masters_DeleteLedgers", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_Masters_DeleteLedgers_ReadyToFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_Masters_DeleteLedgers_ReadyToFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_Masters_Empty_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_Masters_Empty_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_Masters_ParentsOfLedgers() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_Masters_ParentsOfLedgers", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_Masters_ParentsOfLedgers_ReadyToFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_Masters_ParentsOfLedgers_ReadyToFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_Masters_Sample_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_Masters_Sample_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_Masters_StockGrp4StockItems() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_Masters_StockGrp4StockItems", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_Masters_StockGrp4StockItems_ReadyToFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_Masters_StockGrp4StockItems_ReadyToFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_Masters_Update_Empty_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_Masters_Update_Empty_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_Masters_Update_SampleData() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_Masters_Update_SampleData", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_Vouchers_Empty_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_Vouchers_Empty_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Accounting_Vouchers_Sample_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Accounting_Vouchers_Sample_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_All_Vouchers_Mandatory_Fields_Sample_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_All_Vouchers_Mandatory_Fields_Sample_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Attendance_Masters_Empty_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Attendance_Masters_Empty_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Attendance_Masters_Sample_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Attendance_Masters_Sample_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Attendance_Masters_Update_Empty_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Attendance_Masters_Update_Empty_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Attendance_Masters_Update_Sample_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Attendance_Masters_Update_Sample_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Attendance_Vouchers_Empty_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Attendance_Vouchers_Empty_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Attendance_Vouchers_Sample_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Attendance_Vouchers_Sample_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_BankAndCash() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_BankAndCash", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Convert2Vch() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Convert2Vch", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property E2T_CreditNote_Ready2Fill_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_CreditNote_Ready2Fill_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_CreditNote_Sample_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_CreditNote_Sample_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_DebitNote_Ready2Fill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_DebitNote_Ready2Fill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_DebitNote_Sample_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_DebitNote_Sample_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_DeliveryNote_Ready2Fill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_DeliveryNote_Ready2Fill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_DeliveryNote_Sample_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_DeliveryNote_Sample_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_HarmoniseSheet() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_HarmoniseSheet", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Inventories_BillWise_Masters_Empty_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Inventories_BillWise_Masters_Empty_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Inventories_BillWise_Masters_Sample_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Inventories_BillWise_Masters_Sample_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Inventories_BillWise_Vouchers_Empty_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Inventories_BillWise_Vouchers_Empty_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Inventories_BillWise_Vouchers_Sample_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Inventories_BillWise_Vouchers_Sample_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Inventories_CostCentre_Vouchers_Empty_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Inventories_CostCentre_Vouchers_Empty_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Inventories_CostCentre_Vouchers_Sample_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Inventories_CostCentre_Vouchers_Sample_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Inventories_CostCentres_BillWise_Masters_Empty_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Inventories_CostCentres_BillWise_Masters_Empty_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Inventories_CostCentres_BillWise_Masters_Sample_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Inventories_CostCentres_BillWise_Masters_Sample_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Inventories_CostCentres_BillWise_Vouchers_Empty_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Inventories_CostCentres_BillWise_Vouchers_Empty_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Inventories_CostCentres_BillWise_Vouchers_Sample_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Inventories_CostCentres_BillWise_Vouchers_Sample_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Inventories_CostCentres_Masters_Empty_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Inventories_CostCentres_Masters_Empty_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Inventories_CostCentres_Masters_Sample_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Inventories_CostCentres_Masters_Sample_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Inventories_CostCentres_Masters_Update_Empty_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Inventories_CostCentres_Masters_Update_Empty_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Inventories_CostCentres_Masters_Update_SampleData() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Inventories_CostCentres_Masters_Update_SampleData", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Inventories_CostCentres_Vouchers_Empty_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Inventories_CostCentres_Vouchers_Empty_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Inventories_CostCentres_Vouchers_Sample_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Inventories_CostCentres_Vouchers_Sample_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Inventories_Masters_Empty_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Inventories_Masters_Empty_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Inventories_Masters_Sample_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Inventories_Masters_Sample_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Inventories_Masters_Update_Empty_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Inventories_Masters_Update_Empty_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Inventories_Masters_Update_SampleData() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Inventories_Masters_Update_SampleData", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Inventories_Vouchers_Empty_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Inventories_Vouchers_Empty_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Inventories_Vouchers_Sample_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Inventories_Vouchers_Sample_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Mapping() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Mapping", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Masters() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Masters", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Purchase() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Purchase", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property E2T_ReceiptAndPayment() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_ReceiptAndPayment", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property E2T_ReceiptNote_Ready2Fill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_ReceiptNote_Ready2Fill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_ReceiptNote_Sample_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_ReceiptNote_Sample_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Salaries() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Salaries", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property E2T_SalesReturns() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_SalesReturns", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property E2T_ServiceAndJournal() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_ServiceAndJournal", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Statistics() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Statistics", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property E2T_Vouchers() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("E2T_Vouchers", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property E2TP_BankCash() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("E2TP_BankCash", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property E2TP_Purchase() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("E2TP_Purchase", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property E2TP_Receipt() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("E2TP_Receipt", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property E2TP_Sales() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("E2TP_Sales", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property E2TP_ServiceJVs() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("E2TP_ServiceJVs", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Employee() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Employee", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Exce() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Exce", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ExcelChart() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ExcelChart", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ExcelLog() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ExcelLog", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Exception() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Exception", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ExistingUser() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ExistingUser", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property extract_icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("extract_icon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property FAQ() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FAQ", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Feedback() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Feedback", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property filter_delete_icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("filter_delete_icon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Filter_options_icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Filter_options_icon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property FilterAndExtract() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FilterAndExtract", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property FormattedSystem() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FormattedSystem", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property FreeTrial() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FreeTrial", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property GeneralInfo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GeneralInfo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property GenerateAutoFromAll() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GenerateAutoFromAll", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property GenerateAutoFromAll1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GenerateAutoFromAll1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Getting_Started_eCAAT_Rel_7_0() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Getting_Started_eCAAT_Rel_7_0", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Godowns() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Godowns", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property GroupSummary() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GroupSummary", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Groupwise() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Groupwise", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Help_icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Help-icon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property HelpContents() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("HelpContents", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property HelpSearch() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("HelpSearch", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property HideUnHide() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("HideUnHide", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property IncomeTax() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("IncomeTax", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property IndexSheets() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("IndexSheets", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property InventoryBalances() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("InventoryBalances", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property InvoiceFormats() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("InvoiceFormats", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property ItemConfiguration() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ItemConfiguration", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Journal() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Journal", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property LedgerAndGroup() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LedgerAndGroup", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property LedgerScrunity1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LedgerScrunity1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property LedgerScrutiny2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LedgerScrutiny2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property LedgerWise() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LedgerWise", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property License() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("License", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Licensing() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Licensing", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property List() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("List", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Map_Vouchers_Sample_data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Map_Vouchers_Sample_data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property MasterInfo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MasterInfo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property MIS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MIS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property MultipleUser() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MultipleUser", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property MUS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MUS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property NLC2TallySQL() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("NLC2TallySQL", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Online() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Online", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property OnlineSupport() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OnlineSupport", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Paid() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Paid", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Payment() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Payment", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Payments() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Payments", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Payments_Readytofill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Payments_Readytofill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property PeriodWise() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PeriodWise", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property PortalLogin() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PortalLogin", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property printpreview32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("printpreview32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ProfTax() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ProfTax", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Purchase() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Purchase", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property PurchaseReturns_MultipleRateInColumns() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("PurchaseReturns_MultipleRateInColumns", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property PurchaseReturns_MultipleRateInColumns_ReadytoFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("PurchaseReturns_MultipleRateInColumns_ReadytoFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property PurchaseReturns_MultipleRateInRows() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("PurchaseReturns_MultipleRateInRows", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property PurchaseReturns_MultipleRateInRows_ReadytoFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("PurchaseReturns_MultipleRateInRows_ReadytoFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property PurchaseReturns_SingleRate_WithColumnLedgerName() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("PurchaseReturns_SingleRate_WithColumnLedgerName", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property PurchaseReturns_SingleRate_WithColumnLedgerName_ReadyToFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("PurchaseReturns_SingleRate_WithColumnLedgerName_ReadyToFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property PurchaseReturns_SingleRateCol() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("PurchaseReturns_SingleRateCol", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property PurchaseReturns_SingleRateCol_ReadytoFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("PurchaseReturns_SingleRateCol_ReadytoFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Purchases_MultipleRateInColumns() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Purchases_MultipleRateInColumns", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Purchases_MultipleRateInColumns_ReadytoFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Purchases_MultipleRateInColumns_ReadytoFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Purchases_MultipleRateInRows() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Purchases_MultipleRateInRows", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Purchases_MultipleRateInRows_ReadytoFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Purchases_MultipleRateInRows_ReadytoFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Purchases_SingleRate_WithColumnLedgerName() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Purchases_SingleRate_WithColumnLedgerName", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Purchases_SingleRate_WithColumnLedgerName_ReadyToFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Purchases_SingleRate_WithColumnLedgerName_ReadyToFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Purchases_SingleRateCol() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Purchases_SingleRateCol", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Purchases_SingleRateCol_ReadytoFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Purchases_SingleRateCol_ReadytoFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Queries() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Queries", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property QueryMasters() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("QueryMasters", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Ratio() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Ratio", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Re_Activate() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Re_Activate", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ReActivate() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReActivate", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Receipt() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Receipt", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Receipts() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Receipts", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Receipts_ReadytoFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Receipts_ReadytoFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property ReceiptsAndPayments() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("ReceiptsAndPayments", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property ReceiptsAndPayments_ReadytoFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("ReceiptsAndPayments_ReadytoFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property RefreshMenu() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RefreshMenu", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Register() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Register", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Register1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Register1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ReleaseNotes() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReleaseNotes", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Renew_License() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Renew_License", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property RepeatedTransaction() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RepeatedTransaction", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Requesticon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Requesticon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property RerunTask() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RerunTask", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property RSF() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RSF", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property RunNBackGround() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RunNBackGround", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Salaries() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Salaries", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Salaries_ReadytoFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Salaries_ReadytoFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Sales() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Sales", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Sales_MultipleRateInColumns() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Sales_MultipleRateInColumns", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Sales_MultipleRateInColumns_ReadytoFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Sales_MultipleRateInColumns_ReadytoFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Sales_MultipleRateInRows() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Sales_MultipleRateInRows", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Sales_MultipleRateInRows_ReadytoFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Sales_MultipleRateInRows_ReadytoFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Sales_PurchasesinSingleSheet() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Sales_PurchasesinSingleSheet", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Sales_PurchasesinSingleSheet_ReadytoFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Sales_PurchasesinSingleSheet_ReadytoFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Sales_SalesReturnsinSingleSheet() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Sales_SalesReturnsinSingleSheet", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Sales_SalesReturnsinSingleSheet_ReadytoFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Sales_SalesReturnsinSingleSheet_ReadytoFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Sales_SingleRate_WithColumnLedgerName() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Sales_SingleRate_WithColumnLedgerName", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Sales_SingleRate_WithColumnLedgerName_ReadyToFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Sales_SingleRate_WithColumnLedgerName_ReadyToFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Sales_SingleRateCol() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Sales_SingleRateCol", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Sales_SingleRateCol_ReadytoFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Sales_SingleRateCol_ReadytoFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property SalesJV_with_AdditionalLedgers_ReadytoFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SalesJV_with_AdditionalLedgers_ReadytoFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property SalesReturns_MultipleRateInColumns() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SalesReturns_MultipleRateInColumns", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property SalesReturns_MultipleRateInColumns_ReadytoFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SalesReturns_MultipleRateInColumns_ReadytoFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property SalesReturns_MultipleRateInRows() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SalesReturns_MultipleRateInRows", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property SalesReturns_MultipleRateInRows_ReadytoFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SalesReturns_MultipleRateInRows_ReadytoFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property SalesReturns_SingleRate_WithColumnLedgerName() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SalesReturns_SingleRate_WithColumnLedgerName", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property SalesReturns_SingleRate_WithColumnLedgerName_ReadyToFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SalesReturns_SingleRate_WithColumnLedgerName_ReadyToFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property SalesReturns_SingleRateCol() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SalesReturns_SingleRateCol", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property SalesReturns_SingleRateCol_ReadytoFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SalesReturns_SingleRateCol_ReadytoFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property SaleswithAdditionalLedger() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SaleswithAdditionalLedger", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property SameSystem() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SameSystem", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Save_Workbook() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Save_Workbook", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property save32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("save32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Schedule3Reports() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Schedule3Reports", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property ScheduleIII_LatestTemplates() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("ScheduleIII_LatestTemplates", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property ScheduleIII_LatestTemplates1() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("ScheduleIII_LatestTemplates1", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property ScheduleIIINewTemplateFormat() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("ScheduleIIINewTemplateFormat", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property SearchAndRun() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SearchAndRun", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Select_All() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Select_All", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Services_Format1() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Services_Format1", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Services_Format1_ReadyToFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Services_Format1_ReadyToFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Services_Format2() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Services_Format2", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Services_Format2_ReadyToFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Services_Format2_ReadyToFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Services_Format3() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Services_Format3", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Services_Format3_ReadyToFill() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Services_Format3_ReadyToFill", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Sparklines() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Sparklines", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Statitics() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Statitics", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property StockGroupDetails() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockGroupDetails", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property StockItem() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockItem", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property StockSummary() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockSummary", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Summarize() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Summarize", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Surrender() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Surrender", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Surrender1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Surrender1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property T_CAAT_Troubleshooting_Guide() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("T_CAAT_Troubleshooting_Guide", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Tally() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Tally", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TallySettings() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TallySettings", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TCAAT_OpenTally() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TCAAT_OpenTally", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TCAAT_OpenTally1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TCAAT_OpenTally1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TCAAT_Release_Notes() As String
            Get
                Return ResourceManager.GetString("TCAAT_Release_Notes", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TCAAT_Sample_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("TCAAT_Sample_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property TCAAT_Software_FAQs() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("TCAAT_Software_FAQs", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property TCAATMod_Accounting() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TCAATMod_Accounting", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TCAATMod_Analyse() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TCAATMod_Analyse", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TCAATMod_Harmonize() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TCAATMod_Harmonize", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TCAATMod_ImportLog() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TCAATMod_ImportLog", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TCAATMod_Inventory() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TCAATMod_Inventory", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TCAATMod_MapVouchers() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TCAATMod_MapVouchers", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TCAATMod_SampleData() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TCAATMod_SampleData", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TCAATMod_Schedule3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TCAATMod_Schedule3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TCAATMod_SearchAndRun() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TCAATMod_SearchAndRun", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TCAATMod_Statistics() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TCAATMod_Statistics", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TCAATMod_Tally() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TCAATMod_Tally", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TDS_Rates() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TDS_Rates", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TE_Accounting() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TE_Accounting", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TE_Analyse() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TE_Analyse", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TE_CostCentre() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TE_CostCentre", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TE_HideUnhide() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TE_HideUnhide", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TE_ImportLog() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TE_ImportLog", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TE_IndexSheet() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TE_IndexSheet", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TE_Inventory() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TE_Inventory", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TE_License() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TE_License", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TE_OpenTally() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TE_OpenTally", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TE_OpenTally1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TE_OpenTally1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TE_Payroll() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TE_Payroll", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TE_Profile() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TE_Profile", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TE_ReActivate() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TE_ReActivate", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TE_ReNew() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TE_ReNew", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TE_Reports() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TE_Reports", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TE_ScheduleIII() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TE_ScheduleIII", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TE_SearchAndRun() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TE_SearchAndRun", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TE_TallyMaster() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TE_TallyMaster", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TE_TestData() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TE_TestData", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TE_TestData1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TE_TestData1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TE_UnInstall() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TE_UnInstall", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TE_UpdateLicense() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TE_UpdateLicense", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TestData() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TestData", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Tick_Mark() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Tick_Mark", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TipOfTheDay() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TipOfTheDay", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Transactions() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Transactions", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Trial_Balance() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Trial_Balance", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TrimAndClean() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TrimAndClean", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property UnInstall() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("UnInstall", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Update() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Update", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property UpdateLicense() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("UpdateLicense", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property UserStatistics() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("UserStatistics", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Utilities() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Utilities", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Validate() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Validate", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ValidateGSTIN() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ValidateGSTIN", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ValidatePattern() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ValidatePattern", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VideoIcon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VideoIcon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property WINCAAT_logo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("WINCAAT_logo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property WinCAAT_Menu_List() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("WinCAAT_Menu_List", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
    End Module
End Namespace
