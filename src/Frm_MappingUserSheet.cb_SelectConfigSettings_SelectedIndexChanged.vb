Option Explicit On
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Net.WebRequestMethods
Imports Microsoft.Office.Interop.Excel
Imports System.Threading.Thread
Imports Microsoft.Office.Interop
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Win32
Imports WINCER_PF.Encrption_Decription
Imports Microsoft.Office.Interop.Word

Imports WINCER_PF.processThread
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json

Imports System.Net.Http
Imports System.Net.Http.Headers

Partial Public Class Frm_MappingUserSheet
    Inherits System.Windows.Forms.Form

    'This sub is used to load the dropdown values after selecting the config name
    Private Sub cb_SelectConfigSettings_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_SelectConfigSettings.SelectedIndexChanged

        ' The wait notice goes up before the database read and the control filling, which all run
        ' in this handler on the UI thread.
        WINCER_PF.processThread.Show("Loading settings...Please wait")

        'Variable used for fetching TypeOfData, date and voucher type, voucher number format, rate, godown, costcategory and costcentre which are the user inputs
        'in the 1st step
        Dim CompNameStr As String = Nothing, TypeOfDataStr As String = Nothing, DateStr As String = Nothing, VchTypeStr As String = Nothing, VchNoStr As String = Nothing

        'Variable used for fetching ledger and inventory inputs from the user in step 2
        Dim LedgerColumnTypeStr As String = Nothing, LeadgerNameIfSingleStr As String = Nothing, DrLedgerStr As String = Nothing, CrLedgerStr As String = Nothing, PartyLedgerStr As String = Nothing, MultipleLedgersStr As String = Nothing,
            OneOrTwoColStr As String = Nothing, DrCrOrPostiveNegativeColStr As String = Nothing, DebitColStr As String = Nothing, CreditColStr As String = Nothing, DrOrCrStr As String = Nothing, amountcolstr As String = Nothing,
            ItemNameStr As String = Nothing, QuantityStr As String = Nothing, LEDGERStr As String = Nothing, UOMStr As String = Nothing, RateStr As String = Nothing, GodownStr As String = Nothing, CostcategoryStr As String = Nothing, CostcentreColStr As String = Nothing,
            CostCategoryDebitColStr As String = Nothing, CostCategoryCreditColStr As String = Nothing, BillTypeStr As String = Nothing,
            BillRefYNNameStr As String = Nothing, BillWiseDebitColStr As String = Nothing, BillWiseCreditColStr As String = Nothing, CreditPeriodColStr As String = Nothing, TransTypeColStr As String = Nothing, PartyNameColStr As String = Nothing, BuyerNameColStr As String = Nothing, RefNoColStr As String = Nothing,
            InstNoColStr As String = Nothing, ValueDateStr As String = Nothing, EnteredByColStr As String = Nothing, BillDueDateColStr As String = Nothing
        'Varibles used for fetching the Voucher Wise and Laser Wise narration column names
        Dim VcherWiseNarrStr As String = Nothing, LedgerWiseNarrStr As String = Nothing
        'These variables are used for the Register report which is used for generating GST sheets
        Dim GSTINColStr As String = Nothing, GSTRegTypeColStr As String = Nothing, PanColStr As String = Nothing, VatTinColStr As String = Nothing, CSTNoColStr As String = Nothing, Address1ColStr As String = Nothing,
            Address2ColStr As String = Nothing, Address3ColStr As String = Nothing, CountryColStr As String = Nothing, StateColStr As String = Nothing, PlaceOfSupplyColStr As String = Nothing, DelRctNoteNumColStr As String = Nothing, DelRctNoteDateColStr As String = Nothing,
            LRNoColStr As String = Nothing, TransporterNameReasonCodeColStr As String = Nothing, DestinationBuyersDNDateColStr As String = Nothing, OrderNoColStr As String = Nothing, OrderDateColStr As String = Nothing, TermsOfPaymtColStr As String = Nothing,
            TermsOfDeliveryColStr As String = Nothing, BatchNoColStr As String = Nothing, InvoiceNumColStr As String = Nothing, InvoiceDateColStr As String = Nothing, B2CCustNameColStr As String = Nothing

        'Create a new instance of the oledbconnection class
        Dim TCAAT_Connection As New OleDbConnection

        ' An exception that escapes the inner Try blocks ends the handler here; the outer Catch
        ' takes down the wait notice and shows the error.
        Try
            'Open database connection for Microsoft access with password.
            Dim strcon As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & pfFolderPath & "\WINCER\T_CAAT\E2TDB.mdb;Jet OLEDB:Database Password=" & "" & ";"
            ' The connection string names a fixed path under pfFolderPath. If the .mdb is missing
            ' or cannot be opened, Open throws into the outer Catch and no control is filled.
            TCAAT_Connection = New OleDbConnection(strcon)
            TCAAT_Connection.Open()

            Dim FetchDataStr As String = ""


            'Query to fetch the config settings from the MapDataConfiguration table based on the config name selected in step 1.
            'This will be displayed as the Default config values for the user to modify the dropdown selection based on the Excel given by the user.
            Try

                ' The reader below reads fields by position, 0 to 65. Adding, removing or
                ' reordering a column here means shifting every Item index in the loop to match.
                FetchDataStr = "Select CompanyName, TypeOfData, VchDate, VchNo, VchrType, LedgerColumnType, LedgerNameIfSingle, DrLedgerName, CrLedgerName, PartyLedgerName, " &
                                "LedgerNameWithColumns, DrOrCrColumns, DebitAmtCol, CreditAmtCol, SplitByOption, DrOrCrCol, Amountcol, ItemName, Quantity, Ledger, UOM, " &
                                "Rate, Godown, Costcategory, Costcentre, CCDebit, CCCredit, BillType, BillRefName, " &
                                "BWDebit, BWCredit, CreditPeriod, TransType, PartyName, BuyerName, RefNo, InstNo, ValueDate, " &
                                "EnteredBy, BillDueDate, VoucherWiseNarration, LedgerWiseNarration, " &
                                "GSTIN, GSTRegType, PAN, VATTinNo, CSTNo, Address1, Address2, Address3, Country, StateName, PlaceOfSupply, Del_Rct_Note_no, Del_Rct_Date, " &
                                "LRNumber, TransporterName_ReasonCode, Destination_BuyersDNDate, OrderNo, OrderDate, TermsOfPayment, TermsOfDelivery, " &
                        "BatchNo, InvoiceNo, InvoiceDate, B2CCustName_UnregisteredDealer_Discount " &
                        "from MapDataConfiguration where CompanyName = ?"

                Dim cmd123 As New OleDbCommand(FetchDataStr)
                cmd123.Connection = TCAAT_Connection
                ' OLE DB binds "?" placeholders by position, so the parameter name is only a
                ' label. If nothing is selected, SelectedItem is Nothing and ToString throws into
                ' the Catch below, which closes the connection and passes the error on.
                cmd123.Parameters.AddWithValue("@CompanyName", cb_SelectConfigSettings.SelectedItem.ToString())
                ' A column name that does not exist in MapDataConfiguration makes ExecuteReader
                ' throw. The Catch then closes the connection and passes the error on.
                Dim objDR31 As OleDbDataReader = cmd123.ExecuteReader
                ' If several rows share the CompanyName, each row overwrites the one before, so
                ' the last row read wins. With no matching row, every variable keeps Nothing.
                While objDR31.Read()
                    ' A NULL field is DBNull, and its ToString gives an empty string. So a NULL
                    ' column yields "" here, while a missing row leaves Nothing.
                    CompNameStr = objDR31.Item(0).ToString()
                    TypeOfDataStr = objDR31.Item(1).ToString()
                    DateStr = objDR31.Item(2).ToString()
                    VchNoStr = objDR31.Item(3).ToString()
                    VchTypeStr = objDR31.Item(4).ToString()
                    LedgerColumnTypeStr = objDR31.Item(5).ToString()
                    LeadgerNameIfSingleStr = objDR31.Item(6).ToString()
                    DrLedgerStr = objDR31.Item(7).ToString()
                    CrLedgerStr = objDR31.Item(8).ToString()
                    PartyLedgerStr = objDR31.Item(9).ToString()
                    MultipleLedgersStr = objDR31.Item(10).ToString()
                    OneOrTwoColStr = objDR31.Item(11).ToString()
                    DrCrOrPostiveNegativeColStr = objDR31.Item(12).ToString()
                    DebitColStr = objDR31.Item(13).ToString()
                    CreditColStr = objDR31.Item(14).ToString()
                    DrOrCrStr = objDR31.Item(15).ToString()
                    amountcolstr = objDR31.Item(16).ToString()
                    ItemNameStr = objDR31.Item(17).ToString()
                    QuantityStr = objDR31.Item(18).ToString()
                    LEDGERStr = objDR31.Item(19).ToString()
                    UOMStr = objDR31.Item(20).ToString()
                    RateStr = objDR31.Item(21).ToString()
                    GodownStr = objDR31.Item(22).ToString()
                    CostcategoryStr = objDR31.Item(23).ToString()
                    CostcentreColStr = objDR31.Item(24).ToString()
                    CostCategoryDebitColStr = objDR31.Item(25).ToString()
                    CostCategoryCreditColStr = objDR31.Item(26).ToString()
                    BillTypeStr = objDR31.Item(27).ToString()
                    BillRefYNNameStr = objDR31.Item(28).ToString()
                    BillWiseDebitColStr = objDR31.Item(29).ToString()
                    BillWiseCreditColStr = objDR31.Item(30).ToString()
                    CreditPeriodColStr = objDR31.Item(31).ToString()
                    TransTypeColStr = objDR31.Item(32).ToString()
                    PartyNameColStr = objDR31.Item(33).ToString()
                    BuyerNameColStr = objDR31.Item(34).ToString()
                    RefNoColStr = objDR31.Item(35).ToString()
                    InstNoColStr = objDR31.Item(36).ToString()
                    ValueDateStr = objDR31.Item(37).ToString()
                    EnteredByColStr = objDR31.Item(38).ToString()
                    BillDueDateColStr = objDR31.Item(39).ToString()
                    VcherWiseNarrStr = objDR31.Item(40).ToString()
                    LedgerWiseNarrStr = objDR31.Item(41).ToString()
                    GSTINColStr = objDR31.Item(42).ToString()
                    GSTRegTypeColStr = objDR31.Item(43).ToString()
                    PanColStr = objDR31.Item(44).ToString()
                    VatTinColStr = objDR31.Item(45).ToString()
                    CSTNoColStr = objDR31.Item(46).ToString()
                    Address1ColStr = objDR31.Item(47).ToString()
                    Address2ColStr = objDR31.Item(48).ToString()
                    Address3ColStr = objDR31.Item(49).ToString()
                    CountryColStr = objDR31.Item(50).ToString()
                    StateColStr = objDR31.Item(51).ToString()
                    PlaceOfSupplyColStr = objDR31.Item(52).ToString()
                    DelRctNoteNumColStr = objDR31.Item(53).ToString()
                    DelRctNoteDateColStr = objDR31.Item(54).ToString()
                    LRNoColStr = objDR31.Item(55).ToString()
                    TransporterNameReasonCodeColStr = objDR31.Item(56).ToString()
                    DestinationBuyersDNDateColStr = objDR31.Item(57).ToString()
                    OrderNoColStr = objDR31.Item(58).ToString()
                    OrderDateColStr = objDR31.Item(59).ToString()
                    TermsOfPaymtColStr = objDR31.Item(60).ToString()
                    TermsOfDeliveryColStr = objDR31.Item(61).ToString()
                    BatchNoColStr = objDR31.Item(62).ToString()
                    InvoiceNumColStr = objDR31.Item(63).ToString()
                    InvoiceDateColStr = objDR31.Item(64).ToString()
                    B2CCustNameColStr = objDR31.Item(65).ToString()
                End While
                ' The connection is closed on both the success path and the failure path, so the
                ' .mdb is not held open while the controls are filled.
                TCAAT_Connection.Close()
            Catch ex As Exception
                TCAAT_Connection.Close()
                Throw
            End Try

            'Populating the text box control on UI with the name of the config selected for the user to use further
            txt_companyName.Text = CompNameStr

            Try
                ' TypeOfData holds several flags in one string and is matched by substring. Boxes
                ' are cleared first, so ticks from an earlier selection do not stay.
                ' If TypeOfDataStr is Nothing, the first Contains throws and no box is ticked.
                chk_Accounting.Checked = False
                chk_Inventory.Checked = False
                chk_CostCentre.Checked = False
                chk_BillWise.Checked = False
                If TypeOfDataStr.Contains("Accounting") Then
                    chk_Accounting.Checked = True
                End If
                If TypeOfDataStr.Contains("Inventories") Then
                    chk_Inventory.Checked = True
                End If
                If TypeOfDataStr.Contains("CostCentre") Then
                    chk_CostCentre.Checked = True
                End If
                If TypeOfDataStr.Contains("BillWise") Then
                    chk_BillWise.Checked = True
                End If
            Catch ex As Exception

            End Try


            'Pre populating the dropdowns based on the data from the table in the config settings UI
            cb_SelectDate.SelectedItem = DateStr
            ' Each value is matched against the combo's current items, so a saved column name must
            ' equal a listed item exactly.
            cb_VchType.SelectedItem = VchTypeStr
            cb_VchNumber.SelectedItem = VchNoStr

            Try
                'Pre populating the ledger radio selection dropdowns under Two column Dr or Cr region 
                If LedgerColumnTypeStr = "Single" Then
                    ' The radio button is set before its combo is filled, for each of the three
                    ' ledger layouts.
                    rb_SingleLedger.Checked = True
                    cb_LedgerName.SelectedItem = LeadgerNameIfSingleStr
                ElseIf LedgerColumnTypeStr = "DrAndCrLedger" Then
                    rb_DRCRLedger.Checked = True
                    cb_DebitLedger.SelectedItem = DrLedgerStr
                    cb_CRLedger.SelectedItem = CrLedgerStr
                Else
                    ' Any LedgerColumnType other than "Single" or "DrAndCrLedger" lands here,
                    ' including an empty value from a NULL column.
                    rb_Multiple.Checked = True
                    cb_PartyLedgerName.SelectedItem = PartyLedgerStr

                    'This splits the column names separated by * and stores them in an array
                    Dim strArray() As String
                    ' Names are stored joined by "*". For example, "Sales*Freight" becomes
                    ' {"Sales", "Freight"}. An empty string gives one empty element. Nothing
                    ' throws into the Catch, and no item is ticked.
                    strArray = MultipleLedgersStr.Split("*"c)

                    Dim stItemCount As Integer = Me.chkl_OtherLedgers.Items.Count
                    For stLoop As Integer = 0 To stItemCount - 1
                        ' The match is exact and case-sensitive. Items not in the list are
                        ' unticked, so ticks from a previous configuration do not remain.
                        If strArray.Contains(chkl_OtherLedgers.Items(stLoop).ToString()) Then
                            chkl_OtherLedgers.SetItemChecked(stLoop, True)
                        Else
                            chkl_OtherLedgers.SetItemChecked(stLoop, False)
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try


            '9:10 PM 11/11/2024
            'Pre populating the amount column names under Two column Dr or Cr region
            Try
                ' The DrAndCr layout uses a single amount column. The one-column and two-column
                ' choices below apply only to the other layouts.
                If LedgerColumnTypeStr = "DrAndCrLedger" Then
                    cb_DRCRLedgerAmount.SelectedItem = amountcolstr
                Else
                    ' Only the exact text "Two" selects the two-column layout. Every other value,
                    ' including empty, falls to the one-column branch.
                    If OneOrTwoColStr = "Two" Then
                        rb_TwoColDrCr.Checked = True
                        cb_Debit.SelectedItem = DrCrOrPostiveNegativeColStr
                        cb_Credit.SelectedItem = DebitColStr

                    Else
                        rb_OneColDrCr.Checked = True
                        ' The value read from the CreditAmtCol field decides between the Dr/Cr
                        ' indicator layout and the sign layout. Anything other than "DrCr" means
                        ' the sign layout.
                        If CreditColStr = "DrCr" Then
                            rb_DRCR.Checked = True
                            cb_Credit.SelectedItem = DrOrCrStr
                            cb_Debit.SelectedItem = amountcolstr
                        Else
                            ' In the sign layout only the amount combo is filled, and cb_Credit
                            ' keeps whatever it held before.
                            rb_NegativeSign.Checked = True
                            cb_Debit.SelectedItem = amountcolstr
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try


            'Pre populating Amount column names as per the config settings UI for Inventory frame
            Try
                ' Each assignment has its own Try, so a failure on one control does not stop the
                ' ones after it.
                cb_ItemName.SelectedItem = ItemNameStr
            Catch ex As Exception
            End Try

            Try
                cb_Qty.SelectedItem = QuantityStr
            Catch ex As Exception
            End Try

            Try
                cb_LedgerItem.SelectedItem = LEDGERStr    '5/2/2024
            Catch ex As Exception
            End Try

            Try
                cb_UOM.SelectedItem = UOMStr
            Catch ex As Exception
            End Try

            Try
                cb_Rate.SelectedItem = RateStr
            Catch ex As Exception
            End Try

            Try
                cb_Godown.SelectedItem = GodownStr
            Catch ex As Exception
            End Try

            Try
                cb_Category.SelectedItem = CostcategoryStr
            Catch ex As Exception
            End Try

            Try
                cb_CostCentre.SelectedItem = CostcentreColStr
            Catch ex As Exception
            End Try

            Try
                cb_CCDebit.SelectedItem = CostCategoryDebitColStr
            Catch ex As Exception
            End Try

            Try
                cb_CCCredit.SelectedItem = CostCategoryCreditColStr
            Catch ex As Exception
            End Try

            Try
                cb_BillType.SelectedItem = BillTypeStr
            Catch ex As Exception
            End Try

            Try
                cb_RefName.SelectedItem = BillRefYNNameStr
            Catch ex As Exception
            End Try

            Try
                cb_BWDebit.SelectedItem = BillWiseDebitColStr
            Catch ex As Exception
            End Try

            Try
                cb_BWCredit.SelectedItem = BillWiseCreditColStr
            Catch ex As Exception
            End Try

            Try
                cb_CreditPeriod.SelectedItem = CreditPeriodColStr
            Catch ex As Exception
            End Try

            Try
                cb_TransType.SelectedItem = TransTypeColStr
            Catch ex As Exception
            End Try

            Try
                cb_PartyName.SelectedItem = PartyNameColStr
            Catch ex As Exception
            End Try

            Try
                cb_BuyerName.SelectedItem = BuyerNameColStr
            Catch ex As Exception
            End Try

            Try
                cb_RefNo.SelectedItem = RefNoColStr
            Catch ex As Exception
            End Try

            Try
                cb_InstNo.SelectedItem = InstNoColStr
            Catch ex As Exception
            End Try

            Try
                cb_ValueDate.SelectedItem = ValueDateStr
            Catch ex As Exception
            End Try

            Try
                cb_EnteredBy.SelectedItem = EnteredByColStr
            Catch ex As Exception
            End Try

            Try
                cb_BillDueDate.SelectedItem = BillDueDateColStr
            Catch ex As Exception
            End Try

            Try
                cb_VoucherNarration.SelectedItem = VcherWiseNarrStr
            Catch ex As Exception
            End Try

            Try
                cb_LedgerWiseNarration.SelectedItem = LedgerWiseNarrStr
            Catch ex As Exception
            End Try

            '6:30 PM
            Try
                ' From here to the end, the combos carry the register-report columns used for the
                ' GST sheets.
                cb_GSTIN.SelectedItem = GSTINColStr
            Catch ex As Exception
            End Try

            Try
                cb_GSTRegType.SelectedItem = GSTRegTypeColStr
            Catch ex As Exception
            End Try

            Try
                cb_Pan.SelectedItem = PanColStr
            Catch ex As Exception
            End Try

            Try
                cb_VatTinNo.SelectedItem = VatTinColStr
            Catch ex As Exception
            End Try

            Try
                cb_CSTNo.SelectedItem = CSTNoColStr
            Catch ex As Exception
            End Try

            Try
                cb_Address1.SelectedItem = Address1ColStr
            Catch ex As Exception
            End Try

            Try
                cb_Address2.SelectedItem = Address2ColStr
            Catch ex As Exception
            End Try

            Try
                cb_Address3.SelectedItem = Address3ColStr
            Catch ex As Exception
            End Try

            Try
                cb_Country.SelectedItem = CountryColStr
            Catch ex As Exception
            End Try

            Try
                cb_StateName.SelectedItem = StateColStr
            Catch ex As Exception
            End Try

            Try
                cb_PlaceOfSupply.SelectedItem = PlaceOfSupplyColStr
            Catch ex As Exception
            End Try

            Try
                cb_DelRecNoteNo.SelectedItem = DelRctNoteNumColStr
            Catch ex As Exception
            End Try

            Try
                cb_DelRecDate.SelectedItem = DelRctNoteDateColStr
            Catch ex As Exception
            End Try

            Try
                cb_LRNo.SelectedItem = LRNoColStr
            Catch ex As Exception
            End Try
            '6:30 PM

            Try
                cb_TransporterNameReasonCode.SelectedItem = TransporterNameReasonCodeColStr
            Catch ex As Exception
            End Try

            Try
                cb_DestinationBuyerDNDate.SelectedItem = DestinationBuyersDNDateColStr
            Catch ex As Exception
            End Try

            Try
                cb_OrderNo.SelectedItem = OrderNoColStr
            Catch ex As Exception
            End Try

            Try
                cb_OrderDate.SelectedItem = OrderDateColStr
            Catch ex As Exception
            End Try

            Try
                cb_TermsOfPayment.SelectedItem = TermsOfPaymtColStr
            Catch ex As Exception
            End Try

            '6:30 PM
            Try
                cb_TermsOfDelivery.SelectedItem = TermsOfDeliveryColStr     '5/2/2024
            Catch ex As Exception
            End Try

            Try
                cb_BatchNum.SelectedItem = BatchNoColStr
            Catch ex As Exception
            End Try

            Try
                cb_InvoiceNum.SelectedItem = InvoiceNumColStr
            Catch ex As Exception
            End Try

            Try
                cb_InvoiceDate.SelectedItem = InvoiceDateColStr
            Catch ex As Exception
            End Try

            Try
                cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem = B2CCustNameColStr
            Catch ex As Exception
            End Try

            ' This is reached only when nothing above escapes to the outer Catch.
            EndPrb()

        Catch ex As Exception
            EndPrb()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    'This is a help button click subroutine
    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        Try
            ' Opens the MapVouchers.html topic inside the help file. Any exception is ignored, so
            ' this handler shows no message if it fails.
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "MapVouchers.html")
        Catch ex As Exception
        End Try
    End Sub

    'This is the button(trigger button) click subroutine for helping users with tips and tricks regarding how to map the fields in the pop up form 
    'TipsOftheday.vb
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim tips As Frm_TCAAT_TipOftheDay = New Frm_TCAAT_TipOftheDay()
        ' Modal: this form waits until the tips window is closed.
        tips.ShowDialog()
    End Sub

    'Function to enable or disable the Cost Category Debit column dropdown if the user selects the checkbox Use Dr amount as CC Debit amount.
    Private Sub Chk_Dr_Amt_as_CC_DR_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Dr_Amt_as_CC_DR.CheckedChanged
        Try
            ' Enabled is always the inverse of Checked. Disabling the combo does not clear its
            ' selected item.
            If Chk_Dr_Amt_as_CC_DR.Checked = True Then
                cb_CCDebit.Enabled = False
            ElseIf Chk_Dr_Amt_as_CC_DR.Checked = False Then
                cb_CCDebit.Enabled = True
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
