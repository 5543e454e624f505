' Holds the load logic, an Excel sort helper and the select-all checkbox handlers for the
' master-information form. On load, the form sets the shared quick-tip key and empties the shared
' display-field lists. Sorting_Data re-sorts the first query table of the sheet named by
' CurrentSheetName on one column, using the Excel interop objects of the add-in's application.
' Each select-all checkbox copies its own Checked value onto a fixed group of option checkboxes.
' The GST master box covers every group that the five smaller GST boxes cover.
Imports Microsoft.Office.Interop


Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that its CheckedChanged handler below can be wired through a Handles
    ''' clause.
    ''' </summary>
    Friend WithEvents Chk_LM_SelectAll As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Opens the tip form modally, so the call does not return until the user closes that dialog.
    ''' </summary>
    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim objFrmAuditSummaryQuickTip As New Frm_TCAAT_TipOftheDay()
        objFrmAuditSummaryQuickTip.ShowDialog()
    End Sub

    ''' <summary>
    ''' GST mode wins when both GST and Pro states are set; both that case and the case with neither
    ''' flag set give "Master Info", and only Pro alone gives "Master".
    ''' </summary>
    Private Sub Frm_MasterInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If GlobalVariable1.GSTCAAT_SelectState = True Then
            GlobalVariable1.QuickTip = "Master Info"
        ElseIf GlobalVariable1.TCAAT_Pro_SelectState = True Then
            GlobalVariable1.QuickTip = "Master"
        Else
            GlobalVariable1.QuickTip = "Master Info"
        End If

        ' Clears all 21 shared display-field lists, the unnumbered one and 1 to 20, so every load
        ' starts with them empty and entries from an earlier use are not carried over.
        GlobalVariable1.TCAAT_DisplayFldList.Clear()
        GlobalVariable1.TCAAT_DisplayFldList1.Clear()
        GlobalVariable1.TCAAT_DisplayFldList2.Clear()
        GlobalVariable1.TCAAT_DisplayFldList3.Clear()
        GlobalVariable1.TCAAT_DisplayFldList4.Clear()
        GlobalVariable1.TCAAT_DisplayFldList5.Clear()
        GlobalVariable1.TCAAT_DisplayFldList6.Clear()
        GlobalVariable1.TCAAT_DisplayFldList7.Clear()
        GlobalVariable1.TCAAT_DisplayFldList8.Clear()
        GlobalVariable1.TCAAT_DisplayFldList9.Clear()
        GlobalVariable1.TCAAT_DisplayFldList10.Clear()
        GlobalVariable1.TCAAT_DisplayFldList11.Clear()
        GlobalVariable1.TCAAT_DisplayFldList12.Clear()
        GlobalVariable1.TCAAT_DisplayFldList13.Clear()
        GlobalVariable1.TCAAT_DisplayFldList14.Clear()
        GlobalVariable1.TCAAT_DisplayFldList15.Clear()
        GlobalVariable1.TCAAT_DisplayFldList16.Clear()
        GlobalVariable1.TCAAT_DisplayFldList17.Clear()
        GlobalVariable1.TCAAT_DisplayFldList18.Clear()
        GlobalVariable1.TCAAT_DisplayFldList19.Clear()
        GlobalVariable1.TCAAT_DisplayFldList20.Clear()
    End Sub

    ''' <summary>
    ''' Sorts ascending by values on one key column, chosen by the sheet name: a name containing
    ''' "Item_Configuration" uses column C and any other name uses B.
    ''' </summary>
    Private Sub Sorting_Data()

        Dim Var As String = Nothing
        ' Contains is case-sensitive, so the name must have exactly this casing to select column
        ' C.
        If CurrentSheetName.Contains("Item_Configuration") Then
            Var = "C"
        Else
            Var = "B"
        End If


        ' The key cell is taken from the active sheet while the sort belongs to the named
        ' worksheet, so the named sheet must be active for the key to fall inside its query table.
        Globals.ThisAddIn.Application.ActiveSheet.Range((Var + "2")).[Select]()
        ' Clears the sort fields first so that earlier keys on the same query table do not remain
        ' as extra sort levels. Without this, Add would stack a new key after them.
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(CType(CurrentSheetName, String)).QueryTables(1).Sort.SortFields.Clear()

        ' For example, on a sheet named "Item_Configuration" the key is C2, so rows are ordered by
        ' column C from row 2 downward.
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(CType(CurrentSheetName, String)).QueryTables(1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range((Var + "2")), _
        SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, _
        DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)


        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(CType(CurrentSheetName, String)).QueryTables(1).Sort
            ' xlYes keeps row 1 fixed as a header, so it is not sorted into the data; MatchCase
            ' False makes the comparison ignore case.
            .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes
            .MatchCase = False
            .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
            .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
            .Apply()
        End With


        ' Moves the selection back to A1, which leaves the key cell selected by the earlier step
        ' unselected once the sort is done.
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
    End Sub

    ''' <summary>
    ''' Setting Checked raises each child's own CheckedChanged event. Clearing this box clears all
    ''' four children, including any the user had ticked one by one.
    ''' </summary>
    Private Sub Chk_GSTRate_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_GSTRate_SelectAll.CheckedChanged
        If Chk_GSTRate_SelectAll.Checked = True Then
            Chk_GSTRates_DetailsRate.Checked = True
            Chk_GSTRates_DetailsGroup.Checked = True
            Chk_GSTRates_SummaryRate.Checked = True
            Chk_GSTRates_SummaryGroup.Checked = True
        Else
            Chk_GSTRates_DetailsRate.Checked = False
            Chk_GSTRates_DetailsGroup.Checked = False
            Chk_GSTRates_SummaryRate.Checked = False
            Chk_GSTRates_SummaryGroup.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the master state onto the four unit-quantity-code options; unchecking the master
    ''' clears them all, whatever their earlier state.
    ''' </summary>
    Private Sub Chk_GSTUQC_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_GSTUQC_SelectAll.CheckedChanged
        If Chk_GSTUQC_SelectAll.Checked = True Then
            Chk_GSTUQC_DetailsShowAll.Checked = True
            Chk_GSTUQC_DetailsShowUnmapped.Checked = True
            Chk_GSTUQC_SummaryShowAll.Checked = True
            Chk_GSTUQC_SummaryShowUnmapped.Checked = True
        Else
            Chk_GSTUQC_DetailsShowAll.Checked = False
            Chk_GSTUQC_DetailsShowUnmapped.Checked = False
            Chk_GSTUQC_SummaryShowAll.Checked = False
            Chk_GSTUQC_SummaryShowUnmapped.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Drives three options: the document summary, the HSN summary and the party GSTIN box.
    ''' </summary>
    Private Sub Chk_GST_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_GST_SelectAll.CheckedChanged
        If Chk_GST_SelectAll.Checked = True Then
            Chk_GSTR1DocSummary.Checked = True
            Chk_GSTRHSNSummary.Checked = True
            Chk_PartyGSTIN.Checked = True
        Else
            Chk_GSTR1DocSummary.Checked = False
            Chk_GSTRHSNSummary.Checked = False
            Chk_PartyGSTIN.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Drives three report options; as in the other groups, there is no partial state, because
    ''' every child takes the master's value.
    ''' </summary>
    Private Sub Chk_GSTReports_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_GSTReports_SelectAll.CheckedChanged
        If Chk_GSTReports_SelectAll.Checked = True Then
            Chk_GSTR1_Details.Checked = True
            Chk_GSTR1_Summary.Checked = True
            Chk_GSTR2.Checked = True
        Else
            Chk_GSTR1_Details.Checked = False
            Chk_GSTR1_Summary.Checked = False
            Chk_GSTR2.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Drives the four return-format and summary-format options for details and for summary.
    ''' </summary>
    Private Sub Chk_GSTR3B_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_GSTR3B_SelectAll.CheckedChanged
        If Chk_GSTR3B_SelectAll.Checked = True Then
            Chk_GSTR3B_DetailsInReturnFormat.Checked = True
            Chk_GSTR3B_DetailsInSummaryFormat.Checked = True
            Chk_GSTR3B_SummaryInReturnFormat.Checked = True
            Chk_GSTR3B_SummaryInSummaryFormat.Checked = True
        Else
            Chk_GSTR3B_DetailsInReturnFormat.Checked = False
            Chk_GSTR3B_DetailsInSummaryFormat.Checked = False
            Chk_GSTR3B_SummaryInReturnFormat.Checked = False
            Chk_GSTR3B_SummaryInSummaryFormat.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Sets the same 18 checkboxes that the five group handlers above set together. It writes the
    ''' children directly and does not touch the group select-all boxes, so those keep whatever
    ''' state they had. For example, after this box is checked, Chk_GSTRate_SelectAll can still show
    ''' unchecked.
    ''' </summary>
    Private Sub Chk_GSTAll_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_GSTAll_SelectAll.CheckedChanged
        If Chk_GSTAll_SelectAll.Checked = True Then
            Chk_GSTRates_DetailsRate.Checked = True
            Chk_GSTRates_DetailsGroup.Checked = True
            Chk_GSTRates_SummaryRate.Checked = True
            Chk_GSTRates_SummaryGroup.Checked = True

            Chk_GSTUQC_DetailsShowAll.Checked = True
            Chk_GSTUQC_DetailsShowUnmapped.Checked = True
            Chk_GSTUQC_SummaryShowAll.Checked = True
            Chk_GSTUQC_SummaryShowUnmapped.Checked = True

            Chk_GSTR1DocSummary.Checked = True
            Chk_GSTRHSNSummary.Checked = True
            Chk_PartyGSTIN.Checked = True

            Chk_GSTR1_Details.Checked = True
            Chk_GSTR1_Summary.Checked = True
            Chk_GSTR2.Checked = True

            Chk_GSTR3B_DetailsInReturnFormat.Checked = True
            Chk_GSTR3B_DetailsInSummaryFormat.Checked = True
            Chk_GSTR3B_SummaryInReturnFormat.Checked = True
            Chk_GSTR3B_SummaryInSummaryFormat.Checked = True
        Else
            Chk_GSTRates_DetailsRate.Checked = False
            Chk_GSTRates_DetailsGroup.Checked = False
            Chk_GSTRates_SummaryRate.Checked = False
            Chk_GSTRates_SummaryGroup.Checked = False

            Chk_GSTUQC_DetailsShowAll.Checked = False
            Chk_GSTUQC_DetailsShowUnmapped.Checked = False
            Chk_GSTUQC_SummaryShowAll.Checked = False
            Chk_GSTUQC_SummaryShowUnmapped.Checked = False

            Chk_GSTR1DocSummary.Checked = False
            Chk_GSTRHSNSummary.Checked = False
            Chk_PartyGSTIN.Checked = False

            Chk_GSTR1_Details.Checked = False
            Chk_GSTR1_Summary.Checked = False
            Chk_GSTR2.Checked = False

            Chk_GSTR3B_DetailsInReturnFormat.Checked = False
            Chk_GSTR3B_DetailsInSummaryFormat.Checked = False
            Chk_GSTR3B_SummaryInReturnFormat.Checked = False
            Chk_GSTR3B_SummaryInSummaryFormat.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Copies the master state onto 15 ledger-master options, covering address, contact, tax,
    ''' duplicate and cash checks. As elsewhere, unchecking the master clears every one of them.
    ''' </summary>
    Private Sub Chk_LM_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LM_SelectAll.CheckedChanged
        If Chk_LM_SelectAll.Checked = True Then
            Chk_LM_Accounts.Checked = True
            Chk_LM_Address.Checked = True
            Chk_AddrBook_DebtorsCreditors.Checked = True
            Chk_ContactDetails.Checked = True
            Chk_EmailId.Checked = True
            Chk_LM_Bank.Checked = True
            Chk_LM_BillWise.Checked = True
            Chk_LM_PAN.Checked = True
            Chk_LM_TDS.Checked = True
            Chk_LM_GST.Checked = True
            Chk_LM_VAT.Checked = True
            Chk_LM_DuplicatePAN.Checked = True
            Chk_LM_DuplicateGSTIN.Checked = True
            Chk_NegativeCash.Checked = True
            Chk_LM_AllLedgerMasters.Checked = True
        Else
            Chk_LM_Accounts.Checked = False
            Chk_LM_Address.Checked = False
            Chk_AddrBook_DebtorsCreditors.Checked = False
            Chk_ContactDetails.Checked = False
            Chk_EmailId.Checked = False
            Chk_LM_Bank.Checked = False
            Chk_LM_BillWise.Checked = False
            Chk_LM_PAN.Checked = False
            Chk_LM_TDS.Checked = False
            Chk_LM_GST.Checked = False
            Chk_LM_VAT.Checked = False
            Chk_LM_DuplicatePAN.Checked = False
            Chk_LM_DuplicateGSTIN.Checked = False
            Chk_NegativeCash.Checked = False
            Chk_LM_AllLedgerMasters.Checked = False
        End If
    End Sub

End Class
