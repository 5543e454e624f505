' Fills the form's column-mapping controls from the header names in gCFOrderFields, which are read
' after LoadGlobalVariables is called. loadcolumndetails first makes the mapping combos editable
' and empties them, the two checked lists and datatab, then adds a placeholder item and one entry
' per header. The same names also go into lst1 and into datatab's columns. Repeated header names
' are recorded in Ary_DuplicateColumnAvailable_JVs, Ary_ListOfDuplicateColumns_JVs and
' Ary_ListOfDuplicateColumnsNo_JVs, and any repeat ends the method early with
' Duplicate_ColumnAvailable_JVs set to "Yes". Otherwise lst1 becomes one autocomplete source
' shared by the combos, and some combos get a first guess chosen by substring matches on
' lowercased header names.
Imports System.Data.OleDb
Imports System.IO
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic
Imports Microsoft.Win32.TaskScheduler
Imports WINCER_GRD
Imports WINCER_PF.processThread
Imports mshtml
Imports System.Web
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Data.SqlClient
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Mixpanel
Imports WINCER_PF

Partial Public Class Frm_ServicesConvertData
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Each call clears the combos, checked lists, datatab, lst1 and the duplicate lists before
    ''' refilling them, so entries from an earlier call never pile up. MySource1 is refilled only
    ''' when the duplicate check passes.
    ''' </summary>
    Protected Sub loadcolumndetails()
        Try

            ' DropDown style lets the user type a column name as well as pick one, and the
            ' autocomplete set up further down completes that typed text. The empty Catch lets the
            ' rest of the load run even if a style change fails. chkl_AdditionalDetails and
            ' chkl_DrOrCr are not part of this block.
            cb_SelectJVDate.DropDownStyle = ComboBoxStyle.DropDown
            cb_VchNumber.DropDownStyle = ComboBoxStyle.DropDown
            cb_DrPartyName.DropDownStyle = ComboBoxStyle.DropDown
            cb_CrPartyName.DropDownStyle = ComboBoxStyle.DropDown
            cb_vchType.DropDownStyle = ComboBoxStyle.DropDown
            cb_Narration.DropDownStyle = ComboBoxStyle.DropDown
            Cbo_LedgerWiseNarration.DropDownStyle = ComboBoxStyle.DropDown
            cb_DrAmt.DropDownStyle = ComboBoxStyle.DropDown
            cb_CrAmt.DropDownStyle = ComboBoxStyle.DropDown
            cb_Category.DropDownStyle = ComboBoxStyle.DropDown
            cb_CostCentre.DropDownStyle = ComboBoxStyle.DropDown
            cb_CCCredit.DropDownStyle = ComboBoxStyle.DropDown
            cb_CCDebit.DropDownStyle = ComboBoxStyle.DropDown
            Cbo_CC_LedgerName.DropDownStyle = ComboBoxStyle.DropDown
            cb_BillType.DropDownStyle = ComboBoxStyle.DropDown
            cb_RefName.DropDownStyle = ComboBoxStyle.DropDown
            cb_BWDebit.DropDownStyle = ComboBoxStyle.DropDown
            cb_BWCredit.DropDownStyle = ComboBoxStyle.DropDown
            cb_CreditPeriod.DropDownStyle = ComboBoxStyle.DropDown
            cb_PurchaseInvoiceNo.DropDownStyle = ComboBoxStyle.DropDown
            cb_TransType.DropDownStyle = ComboBoxStyle.DropDown
            cb_BillDueDate.DropDownStyle = ComboBoxStyle.DropDown
            cb_PartyLedgerName.DropDownStyle = ComboBoxStyle.DropDown
            cb_ValueDate.DropDownStyle = ComboBoxStyle.DropDown
            cb_BuyerName.DropDownStyle = ComboBoxStyle.DropDown
            cb_EnteredBy.DropDownStyle = ComboBoxStyle.DropDown
            cb_InstNo.DropDownStyle = ComboBoxStyle.DropDown
            cb_GSTIN.DropDownStyle = ComboBoxStyle.DropDown
            cb_GSTRegType.DropDownStyle = ComboBoxStyle.DropDown
            cb_Pan.DropDownStyle = ComboBoxStyle.DropDown
            cb_VatTinNo.DropDownStyle = ComboBoxStyle.DropDown
            cb_CSTNo.DropDownStyle = ComboBoxStyle.DropDown
            cb_Address1.DropDownStyle = ComboBoxStyle.DropDown
            cb_Country.DropDownStyle = ComboBoxStyle.DropDown
            cb_StateName.DropDownStyle = ComboBoxStyle.DropDown
            cb_PlaceOfSupply.DropDownStyle = ComboBoxStyle.DropDown
            cb_ItemName.DropDownStyle = ComboBoxStyle.DropDown
            cb_Qty.DropDownStyle = ComboBoxStyle.DropDown
            cb_Rate.DropDownStyle = ComboBoxStyle.DropDown
            cb_LedgerItem.DropDownStyle = ComboBoxStyle.DropDown
            cb_UOM.DropDownStyle = ComboBoxStyle.DropDown
            cb_Godown.DropDownStyle = ComboBoxStyle.DropDown

        Catch ex As Exception

        End Try

        ' Emptying each list first stops a second call from appending the headers after the first
        ' call's entries. The two checked lists are cleared here too but get no placeholder below.
        ' Their item index therefore equals the header position, while a combo's index is the
        ' header position plus one.
        cb_SelectJVDate.Items.Clear()
        cb_VchNumber.Items.Clear()
        cb_DrPartyName.Items.Clear()
        cb_CrPartyName.Items.Clear()
        cb_vchType.Items.Clear()
        cb_Narration.Items.Clear()
        Cbo_LedgerWiseNarration.Items.Clear()
        cb_DrAmt.Items.Clear()
        cb_CrAmt.Items.Clear()
        chkl_AdditionalDetails.Items.Clear()
        chkl_DrOrCr.Items.Clear()
        cb_Category.Items.Clear()

        cb_CostCentre.Items.Clear()
        cb_CCCredit.Items.Clear()
        cb_CCDebit.Items.Clear()
        Cbo_CC_LedgerName.Items.Clear()
        cb_BillType.Items.Clear()
        cb_RefName.Items.Clear()
        cb_BWDebit.Items.Clear()
        cb_BWCredit.Items.Clear()
        cb_CreditPeriod.Items.Clear()
        cb_PurchaseInvoiceNo.Items.Clear()
        cb_TransType.Items.Clear()
        cb_BillDueDate.Items.Clear()
        cb_PartyLedgerName.Items.Clear()

        cb_ValueDate.Items.Clear()
        cb_BuyerName.Items.Clear()
        cb_EnteredBy.Items.Clear()
        cb_InstNo.Items.Clear()
        cb_GSTIN.Items.Clear()
        cb_GSTRegType.Items.Clear()
        cb_Pan.Items.Clear()
        cb_VatTinNo.Items.Clear()
        cb_CSTNo.Items.Clear()
        cb_Address1.Items.Clear()
        cb_Country.Items.Clear()
        cb_StateName.Items.Clear()
        cb_PlaceOfSupply.Items.Clear()
        cb_ItemName.Items.Clear()
        cb_Qty.Items.Clear()
        cb_Rate.Items.Clear()
        cb_LedgerItem.Items.Clear()
        cb_UOM.Items.Clear()
        cb_Godown.Items.Clear()



        ' Both columns and rows are dropped, so datatab leaves this method with one column per
        ' accepted header name and no rows.
        datatab.Columns.Clear()
        datatab.Rows.Clear()

        ' Shown before the header list is read. EndPrb is called on both the duplicate exit and
        ' the normal end of this method.
        processThread.Show("Reading Worksheet...Please wait")


        ' The loop below reads gCFOrderFields, gCFDate and gCFStr, so this call comes before it.
        LoadGlobalVariables()
        '-----------------Load the Header fields of Excel file 




        cb_SelectJVDate.Items.Add("----Select the column----")
        ' Item 0 of every combo is this placeholder, so with headers Date, Party, Total a full
        ' combo holds four items and Party sits at index 2. The scans at the end start at index 0,
        ' but the lowercased placeholder contains none of the searched words, so they never choose
        ' it.
        cb_VchNumber.Items.Add("----Select the column----")
        cb_DrPartyName.Items.Add("----Select the column----")
        cb_CrPartyName.Items.Add("----Select the column----")
        cb_vchType.Items.Add("----Select the column----")
        cb_Narration.Items.Add("----Select the column----")
        Cbo_LedgerWiseNarration.Items.Add("----Select the column----")
        cb_DrAmt.Items.Add("----Select the column----")
        cb_CrAmt.Items.Add("----Select the column----")

        cb_Category.Items.Add("----Select the column----")

        cb_CostCentre.Items.Add("----Select the column----")
        cb_CCCredit.Items.Add("----Select the column----")
        cb_CCDebit.Items.Add("----Select the column----")
        Cbo_CC_LedgerName.Items.Add("----Select the column----")
        cb_BillType.Items.Add("----Select the column----")
        cb_RefName.Items.Add("----Select the column----")
        cb_BWDebit.Items.Add("----Select the column----")
        cb_BWCredit.Items.Add("----Select the column----")
        cb_CreditPeriod.Items.Add("----Select the column----")
        cb_PurchaseInvoiceNo.Items.Add("----Select the column----")
        cb_TransType.Items.Add("----Select the column----")
        cb_BillDueDate.Items.Add("----Select the column----")
        cb_PartyLedgerName.Items.Add("----Select the column----")

        cb_ValueDate.Items.Add("----Select the column----")
        cb_BuyerName.Items.Add("----Select the column----")
        cb_EnteredBy.Items.Add("----Select the column----")
        cb_InstNo.Items.Add("----Select the column----")
        cb_GSTIN.Items.Add("----Select the column----")
        cb_GSTRegType.Items.Add("----Select the column----")
        cb_Pan.Items.Add("----Select the column----")
        cb_VatTinNo.Items.Add("----Select the column----")
        cb_CSTNo.Items.Add("----Select the column----")
        cb_Address1.Items.Add("----Select the column----")
        cb_Country.Items.Add("----Select the column----")
        cb_StateName.Items.Add("----Select the column----")
        cb_PlaceOfSupply.Items.Add("----Select the column----")
        cb_ItemName.Items.Add("----Select the column----")
        cb_Qty.Items.Add("----Select the column----")
        cb_Rate.Items.Add("----Select the column----")
        cb_LedgerItem.Items.Add("----Select the column----")
        cb_UOM.Items.Add("----Select the column----")
        cb_Godown.Items.Add("----Select the column----")


        ' These three lists and lst1 start empty on every call. The first list holds each name
        ' seen so far, the second each repeated name, and the third that repeat's 1-based
        ' position.
        Ary_DuplicateColumnAvailable_JVs.Clear()
        Ary_ListOfDuplicateColumns_JVs.Clear()
        Ary_ListOfDuplicateColumnsNo_JVs.Clear()
        lst1.Clear()


        For i = 0 To gCFOrderFields.Count - 1
            Try
                ' The duplicate check works on the raw name, before "#" becomes ".". With headers
                ' Date, Amount, Date, the third entry (i = 2) adds "Date" to the names list and 3
                ' to the positions list. A fourth Date would add a second entry to each. Names
                ' that differ only by "#" versus "." do not count as repeats here.
                If Ary_DuplicateColumnAvailable_JVs.Contains(gCFOrderFields.Item(i).ToString) Then
                    Ary_ListOfDuplicateColumns_JVs.Add(gCFOrderFields.Item(i).ToString)
                    Ary_ListOfDuplicateColumnsNo_JVs.Add(i + 1)
                Else
                    Ary_DuplicateColumnAvailable_JVs.Add(gCFOrderFields.Item(i).ToString)
                End If
            Catch ex As Exception

            End Try

            ' Only headers for which gCFDate.Contains is true are offered for the voucher date.
            ' Because of this, this combo's indexes do not line up with header positions the way
            ' the full combos' indexes do.
            If gCFDate.Contains(gCFOrderFields.Item(i).ToString) Then
                cb_SelectJVDate.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            End If
            ' Every combo except cb_SelectJVDate and Cbo_CC_LedgerName receives every header, in
            ' header order, with "#" shown as ".".
            cb_vchType.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_VchNumber.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_DrPartyName.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_CrPartyName.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_Narration.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            Cbo_LedgerWiseNarration.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_Category.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))

            ' Cbo_CC_LedgerName is filtered the same way through gCFStr, so its list can be
            ' shorter than the header list.
            If gCFStr.Contains(gCFOrderFields.Item(i).ToString) Then
                Cbo_CC_LedgerName.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            End If

            cb_CostCentre.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_BillType.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_RefName.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_CreditPeriod.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_TransType.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_BillDueDate.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_PartyLedgerName.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))

            cb_ValueDate.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_BuyerName.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_EnteredBy.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_InstNo.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_GSTIN.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_GSTRegType.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_Pan.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_VatTinNo.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_CSTNo.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_Address1.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_Country.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_StateName.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_PlaceOfSupply.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_ItemName.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_Qty.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_Rate.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_LedgerItem.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_UOM.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_Godown.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))

            cb_PurchaseInvoiceNo.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_DrAmt.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_CrAmt.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))

            ' The checked lists get the same display names but no placeholder, so header position
            ' i is item i here.
            chkl_AdditionalDetails.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))


            chkl_DrOrCr.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))

            ' The cost-centre and bill-wise debit and credit combos get the full header list,
            ' unlike Cbo_CC_LedgerName.
            cb_CCCredit.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_CCDebit.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))

            cb_BWDebit.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            cb_BWCredit.Items.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))

            ' lst1 holds display names only. It becomes the autocomplete source once the duplicate
            ' check passes.
            lst1.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))
            Try
                ' Columns.Add throws DuplicateNameException when the table already has that name,
                ' and the empty Catch then drops the column. This can happen without any recorded
                ' repeat: raw headers Rate#1 and Rate.1 both display as Rate.1 and pass the
                ' raw-name duplicate check, but only the first reaches datatab.
                datatab.Columns.Add(gCFOrderFields.Item(i).ToString.Replace("#", "."))

            Catch ex As Exception

            End Try
        Next

        Try
            ' Any repeated header stops the method here. The flag is set to "Yes", EndPrb is
            ' called, and autocomplete and the auto-selection below are skipped. The combos,
            ' checked lists, lst1 and datatab keep what the loop put in them. This method only
            ' ever assigns "Yes" to the flag.
            If Ary_ListOfDuplicateColumns_JVs.Count = 0 Then
            Else
                Duplicate_ColumnAvailable_JVs = "Yes"
                EndPrb()
                Exit Sub

            End If
        Catch ex As Exception

        End Try

        Try

            ' MySource1 is a single instance assigned to every combo below, so it is cleared and
            ' refilled from lst1 rather than built for each combo. Any later change to it shows up
            ' in all of them at once.
            MySource1.Clear()
            MySource1.AddRange(lst1.ToArray)
            ' SuggestAppend with CustomSource completes typed text from all header names. That
            ' includes this combo, whose item list holds only date headers, and Cbo_CC_LedgerName,
            ' which likewise suggests names outside its filtered list.
            cb_SelectJVDate.AutoCompleteCustomSource = MySource1
            cb_SelectJVDate.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_SelectJVDate.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_VchNumber.AutoCompleteCustomSource = MySource1
            cb_VchNumber.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_VchNumber.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_vchType.AutoCompleteCustomSource = MySource1
            cb_vchType.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_vchType.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_DrPartyName.AutoCompleteCustomSource = MySource1
            cb_DrPartyName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_DrPartyName.AutoCompleteSource = AutoCompleteSource.CustomSource
            cb_CrPartyName.AutoCompleteCustomSource = MySource1
            cb_CrPartyName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CrPartyName.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_Narration.AutoCompleteCustomSource = MySource1
            cb_Narration.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Narration.AutoCompleteSource = AutoCompleteSource.CustomSource

            Cbo_LedgerWiseNarration.AutoCompleteCustomSource = MySource1
            Cbo_LedgerWiseNarration.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            Cbo_LedgerWiseNarration.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_Category.AutoCompleteCustomSource = MySource1
            cb_Category.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Category.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_CostCentre.AutoCompleteCustomSource = MySource1
            cb_CostCentre.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CostCentre.AutoCompleteSource = AutoCompleteSource.CustomSource

            Cbo_CC_LedgerName.AutoCompleteCustomSource = MySource1
            Cbo_CC_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            Cbo_CC_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_BillType.AutoCompleteCustomSource = MySource1
            cb_BillType.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_BillType.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_RefName.AutoCompleteCustomSource = MySource1
            cb_RefName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_RefName.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_CreditPeriod.AutoCompleteCustomSource = MySource1
            cb_CreditPeriod.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CreditPeriod.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_TransType.AutoCompleteCustomSource = MySource1
            cb_TransType.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_TransType.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_BillDueDate.AutoCompleteCustomSource = MySource1
            cb_BillDueDate.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_BillDueDate.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_PartyLedgerName.AutoCompleteCustomSource = MySource1
            cb_PartyLedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_PartyLedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_ValueDate.AutoCompleteCustomSource = MySource1
            cb_ValueDate.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_ValueDate.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_BuyerName.AutoCompleteCustomSource = MySource1
            cb_BuyerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_BuyerName.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_EnteredBy.AutoCompleteCustomSource = MySource1
            cb_EnteredBy.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_EnteredBy.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_LedgerItem.AutoCompleteCustomSource = MySource1
            cb_LedgerItem.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_LedgerItem.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_InstNo.AutoCompleteCustomSource = MySource1
            cb_InstNo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_InstNo.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_GSTIN.AutoCompleteCustomSource = MySource1
            cb_GSTIN.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_GSTIN.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_GSTRegType.AutoCompleteCustomSource = MySource1
            cb_GSTRegType.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_GSTRegType.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_Pan.AutoCompleteCustomSource = MySource1
            cb_Pan.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Pan.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_VatTinNo.AutoCompleteCustomSource = MySource1
            cb_VatTinNo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_VatTinNo.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_CSTNo.AutoCompleteCustomSource = MySource1
            cb_CSTNo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CSTNo.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_Address1.AutoCompleteCustomSource = MySource1
            cb_Address1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Address1.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_Country.AutoCompleteCustomSource = MySource1
            cb_Country.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Country.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_StateName.AutoCompleteCustomSource = MySource1
            cb_StateName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_StateName.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_PlaceOfSupply.AutoCompleteCustomSource = MySource1
            cb_PlaceOfSupply.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_PlaceOfSupply.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_ItemName.AutoCompleteCustomSource = MySource1
            cb_ItemName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_ItemName.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_Qty.AutoCompleteCustomSource = MySource1
            cb_Qty.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Qty.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_Rate.AutoCompleteCustomSource = MySource1
            cb_Rate.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Rate.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_UOM.AutoCompleteCustomSource = MySource1
            cb_UOM.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_UOM.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_Godown.AutoCompleteCustomSource = MySource1
            cb_Godown.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Godown.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_PurchaseInvoiceNo.AutoCompleteCustomSource = MySource1
            cb_PurchaseInvoiceNo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_PurchaseInvoiceNo.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_CrAmt.AutoCompleteCustomSource = MySource1
            cb_CrAmt.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CrAmt.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_DrAmt.AutoCompleteCustomSource = MySource1
            cb_DrAmt.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_DrAmt.AutoCompleteSource = AutoCompleteSource.CustomSource


            cb_CrAmt.AutoCompleteCustomSource = MySource1
            cb_CrAmt.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CrAmt.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_CCCredit.AutoCompleteCustomSource = MySource1
            cb_CCCredit.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CCCredit.AutoCompleteSource = AutoCompleteSource.CustomSource
            cb_CCDebit.AutoCompleteCustomSource = MySource1
            cb_CCDebit.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CCDebit.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_BWDebit.AutoCompleteCustomSource = MySource1
            cb_BWDebit.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_BWDebit.AutoCompleteSource = AutoCompleteSource.CustomSource
            cb_BWCredit.AutoCompleteCustomSource = MySource1
            cb_BWCredit.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_BWCredit.AutoCompleteSource = AutoCompleteSource.CustomSource

        Catch ex As Exception
        End Try


        ' Each scan below picks the first item, in list order, whose lowercased text contains any
        ' of its words, then stops. If nothing matches, this method sets no selection on that
        ' combo. Each scan has its own Try, so a failure in one does not skip the rest. For
        ' example, if the date combo holds the placeholder, Bill Date and Date, it selects Bill
        ' Date at index 1.
        Dim pfound As String = ""
        Try
            For pdt = 0 To cb_SelectJVDate.Items.Count - 1
                pfound = ""
                pfound = LCase(cb_SelectJVDate.Items.Item(pdt).ToString)

                If pfound.Contains(LCase("Date")) Then
                    cb_SelectJVDate.SelectedIndex = pdt
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        Dim pfound1 As String = ""
        Try
            For pdt = 0 To cb_VchNumber.Items.Count - 1
                pfound1 = ""
                pfound1 = LCase(cb_VchNumber.Items.Item(pdt).ToString)

                ' The bare "no" term matches inside longer words, so it often decides the pick.
                ' With headers Date, Notes, Invoice Number the combo selects Notes at index 2,
                ' because "notes" contains "no" and comes before Invoice Number. Because the terms
                ' are joined by Or, any one of them is enough.
                If pfound1.Contains(LCase("Invoice Number")) Or pfound1.Contains(LCase("Number")) Or pfound1.Contains(LCase("TransId")) Or pfound1.Contains(LCase("Trans Id")) Or pfound1.Contains(LCase("No")) Then
                    cb_VchNumber.SelectedIndex = pdt
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        'VchTransType

        Dim pfound11 As String = ""
        Try
            For pdt = 0 To cb_vchType.Items.Count - 1
                pfound11 = ""
                pfound11 = LCase(cb_vchType.Items.Item(pdt).ToString)

                ' Only headers naming a voucher type, with or without a space, are picked. There
                ' is no short catch-all term here, so a sheet without such a header leaves this
                ' combo without a selection from this scan.
                If pfound11.Contains(LCase("VchType")) Or pfound11.Contains(LCase("Vch Type")) Or pfound11.Contains(LCase("VoucherType")) Or pfound11.Contains(LCase("Voucher Type")) Then
                    cb_vchType.SelectedIndex = pdt
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try


        Dim pfound2 As String = ""
        Try
            For pdt = 0 To cb_DrPartyName.Items.Count - 1
                pfound2 = ""
                pfound2 = LCase(cb_DrPartyName.Items.Item(pdt).ToString)

                ' Any header containing "name" qualifies, which already covers both recipient
                ' spellings. The credit scan below uses the same words on the same item list, so
                ' both party combos land on the same column; headers Date, Party Name, Total give
                ' both index 2.
                If pfound2.Contains(LCase("Recipient Name")) Or pfound2.Contains(LCase("RecipientName")) Or pfound2.Contains(LCase("Name")) Then
                    cb_DrPartyName.SelectedIndex = pdt
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        Dim pfound3 As String = ""
        Try
            For pdt = 0 To cb_CrPartyName.Items.Count - 1
                pfound3 = ""
                pfound3 = LCase(cb_CrPartyName.Items.Item(pdt).ToString)

                If pfound3.Contains(LCase("Recipient Name")) Or pfound3.Contains(LCase("RecipientName")) Or pfound3.Contains(LCase("Name")) Then
                    cb_CrPartyName.SelectedIndex = pdt
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        Dim pfound4 As String = ""
        Try
            For pdt = 0 To cb_DrAmt.Items.Count - 1
                pfound4 = ""
                pfound4 = LCase(cb_DrAmt.Items.Item(pdt).ToString)

                ' The debit and credit amount combos use the same terms on the same lists, so with
                ' headers Date, Party Name, Total both select index 3. Invoice Value wins only if
                ' it comes before every header containing "total".
                If pfound4.Contains(LCase("Invoice Value")) Or pfound4.Contains(LCase("InvoiceValue")) Or pfound4.Contains(LCase("Total")) Then
                    cb_DrAmt.SelectedIndex = pdt
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        Dim pfound5 As String = ""
        Try
            For pdt = 0 To cb_CrAmt.Items.Count - 1
                pfound5 = ""
                pfound5 = LCase(cb_CrAmt.Items.Item(pdt).ToString)

                If pfound5.Contains(LCase("Invoice Value")) Or pfound5.Contains(LCase("InvoiceValue")) Or pfound5.Contains(LCase("Total")) Then
                    cb_CrAmt.SelectedIndex = pdt
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try


        ' Reached only when no duplicate header was found; the early return above makes its own
        ' EndPrb call.
        EndPrb()
    End Sub

End Class
