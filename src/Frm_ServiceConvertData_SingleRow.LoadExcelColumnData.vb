' Fills the column-mapping drop-downs of the single-row conversion form from the header row of the
' active Excel sheet. LoadExcelColumnData first resets every mapping combo to a placeholder and
' empties datatab. It then reads header cells rightwards from the address in txt_CellAddress to
' the end of the sheet's used range, renaming repeated headers on the sheet itself, and offers
' each header in every combo and as a column of datatab. Finally it pre-selects likely
' description, date, value date, debit and credit columns by keyword, and ticks the single Dr/Cr
' column option when a matching header is present.
Imports WINCER_GRD
Imports Microsoft.Office.Interop
Imports WINCER_Tab.CustomTabControl
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports Microsoft.Win32
Imports WINCER_PF
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json.Linq
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports WINCER_Tab
Imports System.Management

Partial Public Class Frm_ServiceConvertData_SingleRow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds all mapping combos, their shared auto-complete list and the columns of datatab from
    ''' one header row. It expects txt_CellAddress to hold an A1-style address of the first header
    ''' cell on the active sheet. Stages run in a fixed order: styles, clearing, header scan,
    ''' filling, then keyword pre-selection. The pre-selection loops read the combo items, so they
    ''' only work after the items are filled. A failure is swallowed and leaves the form in whatever
    ''' state the last completed stage reached.
    ''' </summary>
    Protected Sub LoadExcelColumnData()
        ' The outer Try catches everything silently. An unreadable cell address, for example, ends
        ' the method after the combos were cleared and given only their placeholder.
        Try
            Try
                ' The DropDown style lets the user type into each combo. WinForms combos only
                ' accept a custom auto-complete source in this style, and the filling stage later
                ' assigns one.
                cb_CreAmt.DropDownStyle = ComboBoxStyle.DropDown
                cb_DebAmt.DropDownStyle = ComboBoxStyle.DropDown
                cb_Description.DropDownStyle = ComboBoxStyle.DropDown
                cb_SelectDate.DropDownStyle = ComboBoxStyle.DropDown
                cb_CorrLedgerColumn.DropDownStyle = ComboBoxStyle.DropDown
                cb_Category.DropDownStyle = ComboBoxStyle.DropDown
                cb_CostCentre.DropDownStyle = ComboBoxStyle.DropDown
                cb_CCCredit.DropDownStyle = ComboBoxStyle.DropDown
                cb_CCDebit.DropDownStyle = ComboBoxStyle.DropDown
                cb_BillType.DropDownStyle = ComboBoxStyle.DropDown
                cb_BWDebit.DropDownStyle = ComboBoxStyle.DropDown
                cb_BWCredit.DropDownStyle = ComboBoxStyle.DropDown
                cb_CreditPeriod.DropDownStyle = ComboBoxStyle.DropDown
                cb_SalesRefNo.DropDownStyle = ComboBoxStyle.DropDown
                cb_TransType.DropDownStyle = ComboBoxStyle.DropDown
                cb_BillDueDate.DropDownStyle = ComboBoxStyle.DropDown
                cb_PartyName.DropDownStyle = ComboBoxStyle.DropDown
                cb_ValueDate.DropDownStyle = ComboBoxStyle.DropDown
                cb_BuyerName.DropDownStyle = ComboBoxStyle.DropDown
                cb_EnteredBy.DropDownStyle = ComboBoxStyle.DropDown
                cb_RefName.DropDownStyle = ComboBoxStyle.DropDown
                cb_GSTIN.DropDownStyle = ComboBoxStyle.DropDown
                cb_GSTRegType.DropDownStyle = ComboBoxStyle.DropDown
                cb_Pan.DropDownStyle = ComboBoxStyle.DropDown
                cb_VatTinNo.DropDownStyle = ComboBoxStyle.DropDown
                cb_CSTNo.DropDownStyle = ComboBoxStyle.DropDown
                cb_Address1.DropDownStyle = ComboBoxStyle.DropDown
                cb_Country.DropDownStyle = ComboBoxStyle.DropDown
                cb_StateName.DropDownStyle = ComboBoxStyle.DropDown
                cb_PlaceOfSupply.DropDownStyle = ComboBoxStyle.DropDown
                cb_vchType.DropDownStyle = ComboBoxStyle.DropDown
                cb_VchNumber.DropDownStyle = ComboBoxStyle.DropDown
                cb_DrPartyName.DropDownStyle = ComboBoxStyle.DropDown
                cb_DrAmt.DropDownStyle = ComboBoxStyle.DropDown
                cb_CrPartyName.DropDownStyle = ComboBoxStyle.DropDown
                cb_CrAmt.DropDownStyle = ComboBoxStyle.DropDown
            Catch ex As Exception

            End Try


            ' Stops Excel redrawing while headers are read cell by cell and repeated headers are
            ' rewritten on the sheet.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ' datatab is emptied so that its columns can be rebuilt to match only the header row
            ' read below.
            datatab.Columns.Clear() : datatab.Rows.Clear()
            ' Every combo is cleared first so that headers from an earlier call are not listed
            ' twice.
            cb_CreAmt.Items.Clear() : cb_DebAmt.Items.Clear() : cb_Description.Items.Clear() : cb_SelectDate.Items.Clear() : cb_Category.Items.Clear() : cb_CostCentre.Items.Clear() : cb_CCCredit.Items.Clear() : cb_CCDebit.Items.Clear() : cb_BillType.Items.Clear() : cb_BWDebit.Items.Clear() : cb_BWCredit.Items.Clear() : cb_CreditPeriod.Items.Clear() : cb_SalesRefNo.Items.Clear() : cb_TransType.Items.Clear()
            cb_BillDueDate.Items.Clear() : cb_PartyName.Items.Clear() : cb_ValueDate.Items.Clear() : cb_BuyerName.Items.Clear() : cb_EnteredBy.Items.Clear() : cb_RefName.Items.Clear() : cb_GSTIN.Items.Clear() : cb_GSTRegType.Items.Clear()
            cb_Pan.Items.Clear() : cb_VatTinNo.Items.Clear() : cb_CSTNo.Items.Clear() : cb_Address1.Items.Clear()
            cb_Country.Items.Clear() : cb_StateName.Items.Clear() : cb_PlaceOfSupply.Items.Clear() : cb_CorrLedgerColumn.Items.Clear()
            cb_vchType.Items.Clear() : cb_VchNumber.Items.Clear() : cb_DrPartyName.Items.Clear() : cb_DrAmt.Items.Clear() : cb_CrPartyName.Items.Clear() : cb_CrAmt.Items.Clear()

            ' The placeholder sits at index 0, so the first header is item 1. None of the
            ' pre-selection keywords occur in its text, so those searches never choose it.
            cb_CreAmt.Items.Add("----Select the column----") : cb_DebAmt.Items.Add("----Select the column----") : cb_Description.Items.Add("----Select the column----")
            cb_SelectDate.Items.Add("----Select the column----") : cb_Category.Items.Add("----Select the column----") : cb_CostCentre.Items.Add("----Select the column----") : cb_CCCredit.Items.Add("----Select the column----")
            cb_CCDebit.Items.Add("----Select the column----") : cb_BillType.Items.Add("----Select the column----") : cb_BWDebit.Items.Add("----Select the column----") : cb_BWCredit.Items.Add("----Select the column----")
            cb_CreditPeriod.Items.Add("----Select the column----") : cb_SalesRefNo.Items.Add("----Select the column----") : cb_TransType.Items.Add("----Select the column----")
            cb_BillDueDate.Items.Add("----Select the column----") : cb_PartyName.Items.Add("----Select the column----") : cb_ValueDate.Items.Add("----Select the column----")
            cb_BuyerName.Items.Add("----Select the column----") : cb_EnteredBy.Items.Add("----Select the column----") : cb_RefName.Items.Add("----Select the column----")
            cb_GSTIN.Items.Add("----Select the column----") : cb_GSTRegType.Items.Add("----Select the column----") : cb_Pan.Items.Add("----Select the column----")
            cb_VatTinNo.Items.Add("----Select the column----") : cb_CSTNo.Items.Add("----Select the column----") : cb_Address1.Items.Add("----Select the column----")
            cb_Country.Items.Add("----Select the column----") : cb_StateName.Items.Add("----Select the column----") : cb_PlaceOfSupply.Items.Add("----Select the column----") : cb_CorrLedgerColumn.Items.Add("----Select the column----")
            cb_vchType.Items.Add("----Select the column----") : cb_VchNumber.Items.Add("----Select the Column----") : cb_DrPartyName.Items.Add("----Select the Column----") : cb_DrAmt.Items.Add("----Select the Column----") : cb_CrPartyName.Items.Add("----Select the Column----") : cb_CrAmt.Items.Add("----Select the Column----")

            '//Column//
            Dim DColCelladd As String = "" : Dim Columncnt As Integer = 0
            ' The last used column number: where the used range starts plus its width. With the
            ' range starting in column 3 and 10 columns wide, columns up to 12 are read.
            Columncnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1

            ' Example: "B3" makes the scan read row 3 starting from column 2.
            DColCelladd = txt_CellAddress.Text

            Dim fcol As Integer = 0 : Dim frow As Integer = 0
            ' Column and row come from the same typed address. If the address is not a valid
            ' range, this throws and the outer Catch ends the method.
            fcol = Globals.ThisAddIn.Application.ActiveSheet.Range(DColCelladd).Column
            frow = Globals.ThisAddIn.Application.ActiveSheet.Range(DColCelladd).Row
            ' List holds the header texts in sheet order and ListData the matching column letters.
            ' Both grow only for non-empty cells, so position i in one matches position i in the
            ' other.
            Dim List As New List(Of String) : Dim ListData As New List(Of String)

            ' The scan includes both ends. If the typed cell lies right of the used range, no
            ' column is read and List stays empty.
            For ivc As Integer = fcol To Columncnt
                ' Blank header cells are skipped, so a gap in the header row shifts later headers
                ' down by one position in List.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(frow, ivc).Value IsNot Nothing Then
                    ' A failure on one header cell skips only that cell and the scan moves on to
                    ' the next column.
                    Try
                        ' A repeated header is renamed on the sheet itself by appending "_1",
                        ' because datatab cannot take two columns with the same name. The suffix
                        ' counts up until the name is unused: headers Amount, Amount, Amount become
                        ' Amount, Amount_1, Amount_2.
                        If List.Contains(Globals.ThisAddIn.Application.ActiveSheet.Cells(frow, ivc).Value) Then
                            Dim dupNo As Integer = 1
                            Do While List.Contains(Globals.ThisAddIn.Application.ActiveSheet.Cells(frow, ivc).Value & "_" & dupNo)
                                dupNo += 1
                            Loop
                            ' This writes to the workbook, so the renamed header remains on the
                            ' sheet after the form closes.
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(frow, ivc) = Globals.ThisAddIn.Application.ActiveSheet.Cells(frow, ivc).Value & "_" & dupNo
                            List.Add(Globals.ThisAddIn.Application.ActiveSheet.Cells(frow, ivc).Value)
                            ' The address comes back as "$D$5". Splitting on "$" gives "", "D",
                            ' "5", and element 1 is the column letter D.
                            ListData.Add(Split(Globals.ThisAddIn.Application.ActiveSheet.Cells(frow, ivc).Address, "$")(1))
                        Else
                            List.Add(Globals.ThisAddIn.Application.ActiveSheet.Cells(frow, ivc).Value)
                            ListData.Add(Split(Globals.ThisAddIn.Application.ActiveSheet.Cells(frow, ivc).Address, "$")(1))
                        End If
                    Catch ex As Exception

                    End Try
                End If
            Next
            ' Filling runs only when the header count is not exactly one. With a single header,
            ' every combo keeps only its placeholder and datatab gets no columns. With no headers
            ' the loop body never runs, but the later steps still execute.
            If List.Count <> 1 Then
                For ivc As Integer = 0 To List.Count - 1
                    Dim Value As String = ""
                    Try
                        ' A header that cannot be turned into text leaves Value empty, and the
                        ' combos then skip it.
                        Value = List(ivc).ToString()
                    Catch ex As Exception

                    End Try
                    ' In VB an empty string compares equal to Nothing, so both tests reduce to
                    ' whether Value is non-empty.
                    If Value <> "" Or Value <> Nothing Then
                        cb_CreAmt.Items.Add(Value) : cb_DebAmt.Items.Add(Value) : cb_Description.Items.Add(Value)
                        cb_SelectDate.Items.Add(Value) : cb_ValueDate.Items.Add(Value) : cb_CorrLedgerColumn.Items.Add(Value) : cb_Category.Items.Add(Value) : cb_CostCentre.Items.Add(Value) : cb_CCCredit.Items.Add(Value) : cb_CCDebit.Items.Add(Value)
                        cb_BillType.Items.Add(Value) : cb_RefName.Items.Add(Value) : cb_BWDebit.Items.Add(Value) : cb_BWCredit.Items.Add(Value) : cb_CreditPeriod.Items.Add(Value) : cb_SalesRefNo.Items.Add(Value) : cb_TransType.Items.Add(Value)
                        cb_BillDueDate.Items.Add(Value) : cb_PartyName.Items.Add(Value) : cb_BuyerName.Items.Add(Value) : cb_EnteredBy.Items.Add(Value) : cb_GSTIN.Items.Add(Value) : cb_GSTRegType.Items.Add(Value) : cb_Pan.Items.Add(Value)
                        cb_VatTinNo.Items.Add(Value) : cb_CSTNo.Items.Add(Value) : cb_Address1.Items.Add(Value) : cb_Country.Items.Add(Value) : cb_StateName.Items.Add(Value) : cb_PlaceOfSupply.Items.Add(Value)
                        ' Headers are also collected in lst1, which feeds the shared auto-complete
                        ' list below.
                        lst1.Add(Value) : cb_vchType.Items.Add(Value) : cb_VchNumber.Items.Add(Value) : cb_DrPartyName.Items.Add(Value) : cb_DrAmt.Items.Add(Value) : cb_CrPartyName.Items.Add(Value) : cb_CrAmt.Items.Add(Value)

                    End If
                    ' This runs for every header, even one skipped by the combos. datatab
                    ' therefore gets one column per entry of List, in the same left-to-right
                    ' order.
                    datatab.Columns.Add(Value)
                Next
                Try
                    ' One collection, MySource1, serves as the suggestion source for every combo.
                    ' Typing in any combo suggests from the same header names.
                    MySource1.AddRange(lst1.ToArray())
                    ' SuggestAppend shows a list of matching headers and completes the typed text
                    ' with the first match.
                    cb_CreAmt.AutoCompleteCustomSource = MySource1 : cb_CreAmt.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_CreAmt.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_DebAmt.AutoCompleteCustomSource = MySource1 : cb_DebAmt.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_DebAmt.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_Description.AutoCompleteCustomSource = MySource1 : cb_Description.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_Description.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_SelectDate.AutoCompleteCustomSource = MySource1 : cb_SelectDate.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_SelectDate.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_ValueDate.AutoCompleteCustomSource = MySource1 : cb_ValueDate.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_ValueDate.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_CorrLedgerColumn.AutoCompleteCustomSource = MySource1 : cb_CorrLedgerColumn.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_CorrLedgerColumn.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_Category.AutoCompleteCustomSource = MySource1 : cb_Category.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_Category.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_CostCentre.AutoCompleteCustomSource = MySource1 : cb_CostCentre.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_CostCentre.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_CCCredit.AutoCompleteCustomSource = MySource1 : cb_CCCredit.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_CCCredit.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_CCDebit.AutoCompleteCustomSource = MySource1 : cb_CCDebit.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_CCDebit.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_BillType.AutoCompleteCustomSource = MySource1 : cb_BillType.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_BillType.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_RefName.AutoCompleteCustomSource = MySource1 : cb_RefName.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_RefName.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_BWDebit.AutoCompleteCustomSource = MySource1 : cb_BWDebit.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_BWDebit.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_BWCredit.AutoCompleteCustomSource = MySource1 : cb_BWCredit.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_BWCredit.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_CreditPeriod.AutoCompleteCustomSource = MySource1 : cb_CreditPeriod.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_CreditPeriod.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_SalesRefNo.AutoCompleteCustomSource = MySource1 : cb_SalesRefNo.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_SalesRefNo.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_TransType.AutoCompleteCustomSource = MySource1 : cb_TransType.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_TransType.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_BillDueDate.AutoCompleteCustomSource = MySource1 : cb_BillDueDate.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_BillDueDate.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_PartyName.AutoCompleteCustomSource = MySource1 : cb_PartyName.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_PartyName.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_BuyerName.AutoCompleteCustomSource = MySource1 : cb_BuyerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_BuyerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_EnteredBy.AutoCompleteCustomSource = MySource1 : cb_EnteredBy.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_EnteredBy.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_GSTIN.AutoCompleteCustomSource = MySource1 : cb_GSTIN.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_GSTIN.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_GSTRegType.AutoCompleteCustomSource = MySource1 : cb_GSTRegType.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_GSTRegType.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_Pan.AutoCompleteCustomSource = MySource1 : cb_Pan.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_Pan.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_VatTinNo.AutoCompleteCustomSource = MySource1 : cb_VatTinNo.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_VatTinNo.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_CSTNo.AutoCompleteCustomSource = MySource1 : cb_CSTNo.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_CSTNo.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_Address1.AutoCompleteCustomSource = MySource1 : cb_Address1.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_Address1.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_Country.AutoCompleteCustomSource = MySource1 : cb_Country.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_Country.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_StateName.AutoCompleteCustomSource = MySource1 : cb_StateName.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_StateName.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_PlaceOfSupply.AutoCompleteCustomSource = MySource1 : cb_PlaceOfSupply.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_PlaceOfSupply.AutoCompleteSource = AutoCompleteSource.CustomSource

                    cb_vchType.AutoCompleteCustomSource = MySource1 : cb_vchType.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_vchType.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_VchNumber.AutoCompleteCustomSource = MySource1 : cb_VchNumber.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_VchNumber.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_DrPartyName.AutoCompleteCustomSource = MySource1 : cb_DrPartyName.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_DrPartyName.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_DrAmt.AutoCompleteCustomSource = MySource1 : cb_DrAmt.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_DrAmt.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_CrPartyName.AutoCompleteCustomSource = MySource1 : cb_CrPartyName.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_CrPartyName.AutoCompleteSource = AutoCompleteSource.CustomSource
                    cb_CrAmt.AutoCompleteCustomSource = MySource1 : cb_CrAmt.AutoCompleteMode = AutoCompleteMode.SuggestAppend : cb_CrAmt.AutoCompleteSource = AutoCompleteSource.CustomSource

                Catch ex As Exception

                End Try

                ' Inscolumname and Instt are declared here for the description search. Only
                ' Inscolumname is used.
                Dim Inscolumname As String = ""
                Dim Instt As Integer = 0
                Try
                    ' The description search walks every item, including the placeholder at 0. The
                    ' chosen index is the item's own position, so no offset is needed.
                    For InsColcnt As Integer = 0 To cb_Description.Items.Count - 1
                        Inscolumname = ""
                        Inscolumname = LCase(cb_Description.Items(InsColcnt).ToString())
                        ' The match is case-insensitive and on substrings. "Transaction
                        ' Particulars" matches, and the first matching header wins because the
                        ' loop exits.
                        If (Inscolumname.Contains(LCase("Particulars")) Or Inscolumname.Contains(LCase("Description")) Or Inscolumname.Contains(LCase("Narration"))) Then
                            cb_Description.SelectedIndex = InsColcnt
                            Exit For
                        End If
                    Next
                Catch ex As Exception

                End Try

                Dim Datecolumname As String = ""
                Try
                    For Datecnt As Integer = 0 To cb_SelectDate.Items.Count - 1
                        Datecolumname = ""
                        Datecolumname = LCase(cb_SelectDate.Items(Datecnt).ToString())
                        ' The first header whose name contains "date" anywhere is chosen. Headers
                        ' "Txn Date" and "Value Date" select "Txn Date".
                        If (Datecolumname.Contains(LCase("Date"))) Then
                            cb_SelectDate.SelectedIndex = Datecnt
                            Exit For
                        End If
                    Next
                Catch ex As Exception

                End Try
                Dim ValDatecolumname As String = ""
                Try
                    ' This loop has no Exit For, so the last matching header wins. Headers "Txn
                    ' Date" then "Value Date" select "Value Date", while the reverse order selects
                    ' "Txn Date".
                    For ValDatecnt As Integer = 0 To cb_ValueDate.Items.Count - 1
                        ValDatecolumname = ""
                        ValDatecolumname = LCase(cb_ValueDate.Items(ValDatecnt).ToString())
                        ' Any header containing "date" or "val" matches. A plain date column can
                        ' therefore become the value date when no later match follows it.
                        If (ValDatecolumname.Contains(LCase("Date")) Or ValDatecolumname.Contains(LCase("Val"))) Then

                            cb_ValueDate.SelectedIndex = ValDatecnt
                        End If
                    Next
                Catch ex As Exception

                End Try
                Dim DebColcolumname As String = ""
                Try
                    For DebColcnt As Integer = 0 To cb_DebAmt.Items.Count - 1
                        DebColcolumname = ""
                        DebColcolumname = LCase(cb_DebAmt.Items(DebColcnt).ToString())
                        ' The debit column is the first header containing "debit" or "withdraw".
                        ' For example, "Withdrawal Amt" matches.
                        If (DebColcolumname.Contains(LCase("Debit")) Or DebColcolumname.Contains(LCase("Withdraw"))) Then
                            cb_DebAmt.SelectedIndex = DebColcnt
                            Exit For
                        End If
                    Next
                Catch ex As Exception

                End Try
                Dim CreColcolumname As String = ""
                Try
                    For CreColcnt As Integer = 0 To cb_CreAmt.Items.Count - 1
                        CreColcolumname = ""
                        CreColcolumname = LCase(cb_CreAmt.Items(CreColcnt).ToString())
                        ' The credit column is the first header containing "credit" or "deposit".
                        ' A combined "Debit/Credit" header would be picked for both debit and
                        ' credit.
                        If (CreColcolumname.Contains(LCase("Credit")) Or CreColcolumname.Contains(LCase("Deposit"))) Then
                            cb_CreAmt.SelectedIndex = CreColcnt
                            Exit For
                        End If
                    Next
                Catch ex As Exception

                End Try
                Dim CorrColumn As String = ""
                Try

                Catch ex As Exception

                End Try

                ' These are exact, case-sensitive matches against eight spellings of a combined
                ' debit/credit indicator header. "dr/cr" in lower case does not tick
                ' rb_OneColDrCr. No match leaves the option as it was.
                If List.Contains("Dr / Cr") Or List.Contains("Dr/Cr") Or List.Contains("Cr / Dr") Or List.Contains("Cr/Dr") Or List.Contains("Cr|Dr") Or List.Contains("Dr|Cr") Or List.Contains("Cr | Dr") Or List.Contains("Dr | Cr") Then
                    rb_OneColDrCr.Checked = True
                End If

            Else

            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
