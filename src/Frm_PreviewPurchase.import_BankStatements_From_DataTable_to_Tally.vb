' Turns the rows of the preview grid into one voucher-import XML envelope and saves it to xmlpath.
' Each row's cells are read one at a time, each in its own Try, so a missing or unconvertible cell
' leaves that field at its per-row reset value. A few text fields are then escaped, and voucher
' markup is appended to one growing string. Consecutive rows that share a voucher number are
' merged into one VOUCHER element by comparing each row's number with the last written row's and
' with the next grid row's. Payment, Receipt and Contra rows add ledger or bank entries whose sign
' and flags depend on which side, debit or credit, holds the amount. The envelope header and
' closing tags are wrapped around the vouchers after the loop, and the file is written only when
' the new-workbook option is chosen and no file exists at that path yet.
Imports System.IO
Imports System.Xml

Partial Public Class Frm_PreviewPurchase
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the form's dgv_PreviewData grid, BankName, rb_NewWorkbook and xmlpath, and calls
    ''' EndPrb before each message box and again at the end. Nothing is returned; the outcome shows
    ''' only as a message box or a written file.
    ''' </summary>
    Protected Sub import_BankStatements_From_DataTable_to_Tally()
        Try

            ' Collects the VOUCHER elements of all rows; the envelope header is put in front only
            ' after the loop, so an empty string after the loop means no row produced output.
            Dim XML_String As String

            ' d_DATE is not reset inside the loop, so a row whose TrDate cell is missing or
            ' unparseable reuses the previous row's date. Before any date is read it is
            ' DateTime.MinValue, whose year, month and day format below as 10101, because the year
            ' is not padded.
            Dim d_DATE As DateTime = DateTime.MinValue
            Dim Only_Date As String = Nothing

            Dim d_LedgerName As String = Nothing
            Dim d_VchType As String = Nothing
            Dim d_VchNumber As String = Nothing
            ' Both amounts are reset to 0 at the top of each row; a cell that is empty or not
            ' numeric leaves 0, which the Select Case below reads as no amount on that side.
            Dim Debit_Amount As Double = 1
            Dim Credit_Amount As Double = 1
            Dim d_TransType As String = Nothing
            Dim d_Narration As String = Nothing
            ' A DateTime initialised to Nothing is DateTime.MinValue. Unlike most fields it is not
            ' reset per row, so when a row's ValueDate cell can't be read, the previous row's
            ' value date is still written into NAME and BANKERSDATE, while l_Value_Date, which is
            ' reset, stays empty.
            Dim d_ValueDate As DateTime = Nothing
            Dim d_ChequeNo As String = Nothing
            Dim d_PartyLedgerName As String = Nothing
            Dim d_Address As String = Nothing
            Dim d_Country As String = Nothing
            Dim d_GSTIN As String = Nothing
            Dim d_PAN As String = Nothing
            Dim d_PlaceOfSupply As String = Nothing
            Dim d_CSTNo As String = Nothing
            Dim d_VATTinNo As String = Nothing
            Dim d_CostCentre As String = Nothing
            Dim d_SupplierDate As String = Nothing
            Dim d_SupplierInvoice As String = Nothing
            Dim d_IsAdvanceReceipt As String = Nothing
            Dim d_GSTRegisterationType As String = Nothing
            Dim d_BuyerName As String = Nothing

            Dim d_StateName As String = Nothing

            ' Declared without a value, so it holds 0 unless assigned; the branch that groups rows
            ' by voucher number is taken whenever it is not 2.
            Dim Import_Format As Double
            ' Signed amount written into every AMOUNT tag of a row: negative for a debit, positive
            ' for a credit. It is assigned only inside the Select Case and is not reset per row.
            Dim Actual_Paid_Amount As Double = 1
            ' Starts as the form's BankName and is overwritten with the row's ledger name by any
            ' credit row of type Payment, Receipt or Contra. It is never reset per row, and only
            ' the Contra case reads it.
            Dim d_BankName As String = Nothing
            ' l_Add feeds ISDEEMEDPOSITIVE for ledger entries and d_IsAll feeds it for the bank
            ' entry in Payment and Receipt; COMPANY_GSTIN is written into ISPARTYLEDGER. l_Add and
            ' d_IsAll are not reset per row, COMPANY_GSTIN is.
            Dim l_Add As String = Nothing
            Dim d_IsAll As String = Nothing
            Dim l_TaxAdj As String = Nothing
            ' Holds the yyyyMMdd text of the row's value date, written as INSTRUMENTDATE; empty
            ' when the cell can't be read or holds DateTime.MinValue.
            Dim l_Value_Date As String = Nothing
            Dim l_Cheque_No As String = Nothing
            Dim l_Bank_Submit As DateTime = DateTime.MinValue
            Dim COMPANY_GSTIN As String = Nothing
            '==============================================

            Dim Header As String = Nothing
            Dim AllData As String = Nothing

            XML_String = ""

            '==============================================

            AllData = ""
            ' Opening of the import envelope, up to and including the TALLYMESSAGE tag. The
            ' matching closing tags are appended only after the loop, so both parts must be
            ' changed together if a level is added or removed.
            Header = "<ENVELOPE>" & vbCrLf
            Header = Header & "<HEADER>" & vbCrLf
            Header = Header & "<VERSION>1</VERSION>" & vbCrLf
            Header = Header & "<TALLYREQUEST>Import</TALLYREQUEST>" & vbCrLf
            Header = Header & "<TYPE>Data</TYPE>" & vbCrLf
            Header = Header & "<ID>Vouchers</ID>" & vbCrLf
            Header = Header & "</HEADER>" & vbCrLf
            Header = Header & "<BODY>" & vbCrLf
            Header = Header & "<DESC>" & vbCrLf
            Header = Header & "<STATICVARIABLES>" & vbCrLf
            Header = Header & "<IMPORTDUPS>@@DUPIGNORECOMBINE</IMPORTDUPS>" & vbCrLf
            Header = Header & "</STATICVARIABLES>" & vbCrLf
            Header = Header & "</DESC>" & vbCrLf
            Header = Header & "<DATA>" & vbCrLf
            Header = Header & "<TALLYMESSAGE>" & vbCrLf
            '===========

            Dim vch_No_Str As String = Nothing
            ' vch_No_Str holds the voucher number of the last row that was written and is not
            ' reset per row; vch_No_Str1 holds the next grid row's voucher number and is reset
            ' each row. Together they decide where a VOUCHER opens and closes.
            Dim vch_No_Str1 As String = Nothing


            ' Seeded once before the loop; a Contra debit row that comes before any credit row
            ' posts against this ledger.
            d_BankName = BankName

            ' Rows are handled strictly in grid order, because voucher grouping compares each row
            ' with its neighbours; sorting or filtering the grid changes which rows merge into one
            ' voucher.
            For i As Integer = 0 To dgv_PreviewData.Rows.Count - 1

                ' Per-row reset of the text fields, so a cell that fails to read leaves an empty
                ' value rather than the previous row's. d_DATE, d_ValueDate, d_BankName, l_Add,
                ' d_IsAll and Actual_Paid_Amount are not in this list and carry over between rows.
                d_Narration = ""
                d_LedgerName = ""
                d_VchType = ""
                d_VchNumber = ""
                vch_No_Str1 = ""
                Debit_Amount = 0  'if  dgv_Preview.Rows(i).Cells["Debit"].Value is nothing then transct.debit column data is not added in xls 
                Credit_Amount = 0
                COMPANY_GSTIN = ""
                d_ChequeNo = ""
                l_Cheque_No = ""
                d_TransType = ""
                Only_Date = ""
                d_IsAdvanceReceipt = ""
                d_PartyLedgerName = ""
                d_VATTinNo = ""
                d_CSTNo = ""
                d_CostCentre = ""
                d_BuyerName = ""
                d_GSTRegisterationType = ""
                d_GSTIN = ""
                d_PAN = ""
                d_Address = ""
                d_StateName = ""
                d_Country = ""
                d_PlaceOfSupply = ""
                d_SupplierInvoice = ""
                d_SupplierDate = ""
                l_Value_Date = ""

                Try
                    ' The cell's text is converted to DateTime by VB's implicit conversion, which
                    ' parses with the current culture; an empty, null or unparseable cell throws,
                    ' the error is ignored, and the previous date is kept.
                    d_DATE = dgv_PreviewData.Rows(i).Cells("TrDate").Value.ToString()
                Catch ex As Exception
                End Try

                ' Builds yyyyMMdd by hand, zero-padding month and day: month 3 and day 7 give the
                ' year followed by 0307. The year itself is not padded, so years below 1000 give
                ' fewer than eight digits.
                Try
                    Dim tmp_YEAR As String = d_DATE.Year.ToString()
                    Dim tmp_MONTH As String = d_DATE.Month.ToString()

                    Dim tmp_Curr_DAY As String = d_DATE.Day.ToString()
                    If Len(tmp_MONTH) = 1 Then
                        Only_Date = tmp_YEAR & "0" & tmp_MONTH
                    Else
                        Only_Date = tmp_YEAR & tmp_MONTH
                    End If

                    If Len(tmp_Curr_DAY) = 1 Then
                        Only_Date = Only_Date & "0" & tmp_Curr_DAY
                    Else
                        Only_Date = Only_Date & tmp_Curr_DAY
                    End If

                Catch ex As Exception

                End Try

                Try
                    d_LedgerName = dgv_PreviewData.Rows(i).Cells("Led_Name").Value.ToString()
                Catch ex As Exception

                End Try

                Try
                    d_VchType = dgv_PreviewData.Rows(i).Cells("VchType").Value.ToString()

                Catch ex As Exception

                End Try

                Try
                    d_VchNumber = dgv_PreviewData.Rows(i).Cells("VchNumber").Value.ToString()

                Catch ex As Exception

                End Try

                Try
                    ' Looks one row ahead for its voucher number. On the last row Rows(i + 1) is
                    ' out of range, or is a row whose Value is Nothing. The exception is swallowed
                    ' and vch_No_Str1 stays empty, so the final voucher is closed when its own
                    ' number is not empty. The next row is read even if that row will later fail
                    ' the required-field check.
                    vch_No_Str1 = dgv_PreviewData.Rows(i + 1).Cells("VchNumber").Value.ToString()
                Catch ex As Exception
                End Try

                Try
                    ' The text is converted to Double with the current culture, so a cell reading
                    ' 1500 gives 1500. Text the conversion can't parse, such as a currency symbol,
                    ' throws and leaves 0.
                    Debit_Amount = dgv_PreviewData.Rows(i).Cells("Debit").Value.ToString()
                Catch ex As Exception

                End Try

                Try
                    ' Same conversion as Debit; the Select Case below chooses the side by which of
                    ' the two is zero.
                    Credit_Amount = dgv_PreviewData.Rows(i).Cells("Credit").Value.ToString()
                Catch ex As Exception

                End Try

                Try
                    ' Escaped for & and quotes below, and written only as TRANSACTIONTYPE inside
                    ' bank allocations.
                    d_TransType = dgv_PreviewData.Rows(i).Cells("TransType").Value.ToString()
                Catch ex As Exception

                End Try

                Try
                    d_Narration = dgv_PreviewData.Rows(i).Cells("Narration").Value.ToString()
                Catch ex As Exception

                End Try

                Try
                    ' Same implicit conversion as TrDate; if it throws, the formatting below is
                    ' skipped and d_ValueDate keeps the earlier row's value.
                    d_ValueDate = dgv_PreviewData.Rows(i).Cells("ValueDate").Value.ToString()
                    ' A value date equal to DateTime.MinValue is not formatted, which leaves
                    ' l_Value_Date empty.
                    If Not (d_ValueDate = DateTime.MinValue) Then
                        Dim tmp_YEAR As String = d_ValueDate.Year.ToString()
                        Dim tmp_MONTH As String = d_ValueDate.Month.ToString()

                        Dim tmp_Curr_DAY As String = d_ValueDate.Day.ToString()
                        If Len(tmp_MONTH) = 1 Then
                            l_Value_Date = tmp_YEAR & "0" & tmp_MONTH
                        Else
                            l_Value_Date = tmp_YEAR & tmp_MONTH
                        End If

                        If Len(tmp_Curr_DAY) = 1 Then
                            l_Value_Date = l_Value_Date & "0" & tmp_Curr_DAY
                        Else
                            l_Value_Date = l_Value_Date & tmp_Curr_DAY
                        End If
                    End If
                Catch ex As Exception

                End Try


                Try
                    ' Written as INSTRUMENTNUMBER and at the start of the bank allocation NAME,
                    ' exactly as read, with no escaping.
                    d_ChequeNo = dgv_PreviewData.Rows(i).Cells("ChequeNo").Value.ToString()
                Catch ex As Exception

                End Try

                Try
                    d_PartyLedgerName = dgv_PreviewData.Rows(i).Cells("PartyLedgerName").Value.ToString()
                Catch ex As Exception

                End Try

                Try
                    d_Address = dgv_PreviewData.Rows(i).Cells("Address").Value.ToString()
                Catch ex As Exception

                End Try

                '==============================================


                Try
                    d_StateName = dgv_PreviewData.Rows(i).Cells("StateName").Value.ToString()
                Catch ex As Exception

                End Try

                Try
                    d_Country = dgv_PreviewData.Rows(i).Cells("Country").Value.ToString()
                Catch ex As Exception

                End Try

                Try
                    d_GSTIN = dgv_PreviewData.Rows(i).Cells("GSTIN").Value.ToString()
                Catch ex As Exception

                End Try


                Try
                    d_PAN = dgv_PreviewData.Rows(i).Cells("PAN").Value.ToString()
                Catch ex As Exception

                End Try

                Try
                    d_PlaceOfSupply = dgv_PreviewData.Rows(i).Cells("PlaceOfSupply").Value.ToString()
                Catch ex As Exception

                End Try

                Try
                    d_CSTNo = dgv_PreviewData.Rows(i).Cells("CSTNo").Value.ToString()
                Catch ex As Exception

                End Try

                Try
                    d_VATTinNo = dgv_PreviewData.Rows(i).Cells("VATTinNo").Value.ToString()
                Catch ex As Exception

                End Try

                Try
                    ' Looked up by a column name containing a space, unlike the other columns; if
                    ' the grid has no column of that exact name the lookup throws and the field
                    ' stays empty.
                    d_CostCentre = dgv_PreviewData.Rows(i).Cells("Cost Centre").Value.ToString()
                Catch ex As Exception

                End Try

                Try
                    ' ToShortDateString is called late-bound on the cell's Object value, so it
                    ' succeeds only when the cell holds a DateTime. Text, null or DBNull throws
                    ' and leaves d_SupplierDate empty. The result uses the current culture's
                    ' short-date pattern, not yyyyMMdd.
                    d_SupplierDate = dgv_PreviewData.Rows(i).Cells("SupplierDate").Value.ToShortDateString

                    If Not (l_Bank_Submit = DateTime.MinValue) Then
                        Dim tmp_YEAR As String = l_Bank_Submit.Year.ToString()
                        Dim tmp_MONTH As String = l_Bank_Submit.Month.ToString()

                        Dim tmp_Curr_DAY As String = l_Bank_Submit.Day.ToString()
                        If Len(tmp_MONTH) = 1 Then
                            d_SupplierDate = tmp_YEAR & "0" & tmp_MONTH
                        Else
                            d_SupplierDate = tmp_YEAR & tmp_MONTH
                        End If

                        If Len(tmp_Curr_DAY) = 1 Then
                            d_SupplierDate = d_SupplierDate & "0" & tmp_Curr_DAY
                        Else
                            d_SupplierDate = d_SupplierDate & tmp_Curr_DAY
                        End If
                    End If

                Catch ex As Exception

                End Try

                Try
                    d_SupplierInvoice = dgv_PreviewData.Rows(i).Cells("SupplierInvoice").Value.ToString()
                Catch ex As Exception

                End Try

                Try
                    ' Compared case-insensitively with Yes below to choose the TAXADJUSTMENT text.
                    d_IsAdvanceReceipt = dgv_PreviewData.Rows(i).Cells("IsAdvanceReceipt").Value.ToString()
                Catch ex As Exception

                End Try

                Try
                    ' Assigned without ToString: a null cell stores Nothing, which the &
                    ' concatenation later writes as empty. A DBNull cell fails the conversion to
                    ' String, so the field stays empty.
                    d_GSTRegisterationType = dgv_PreviewData.Rows(i).Cells("GSTRegisterationType").Value
                Catch ex As Exception

                End Try

                Try
                    d_BuyerName = dgv_PreviewData.Rows(i).Cells("BuyerName").Value.ToString()
                Catch ex As Exception

                End Try

                ' & must be escaped before the quote, otherwise the & inside &quot; would turn
                ' into &amp;quot;. Only these four fields are escaped. Every other text field is
                ' written into the XML as read, and < and > are not escaped anywhere.
                d_narration = d_narration.Replace("&", "&amp;")
                ' VB identifiers ignore case, so d_narration and d_ledgerName here are the same
                ' variables as d_Narration and d_LedgerName. It is the escaped ledger name that is
                ' compared with BankName further down.
                d_ledgerName = d_ledgerName.Replace("&", "&amp;")
                d_VchType = d_VchType.Replace("&", "&amp;")
                d_TransType = d_TransType.Replace("&", "&amp;")

                d_narration = d_narration.Replace("""", "&quot;")
                d_ledgerName = d_ledgerName.Replace("""", "&quot;")
                d_VchType = d_VchType.Replace("""", "&quot;")
                d_TransType = d_TransType.Replace("""", "&quot;")

                ' Any casing of Yes marks the voucher as an advance receipt; otherwise l_TaxAdj is
                ' Nothing and TAXADJUSTMENT is written empty.
                If LCase(d_IsAdvanceReceipt) = LCase("Yes") Then
                    l_TaxAdj = "Advance Receipt"
                Else
                    l_TaxAdj = Nothing
                End If

                '=========================================

                If Not d_VchType = "" And Not d_LedgerName = "" And Not Only_Date = "" And Not Actual_Paid_Amount = 0 Then

                    '==========CHECKING WHETHER VOUCHER IS PURCHASE OR BANK ENTRY=================================================================

                    If Not (Import_Format = 2) Then
                        ' Rows reach this point only when voucher type, ledger name and date are
                        ' all non-empty and the amount check passes. A VOUCHER is opened only when
                        ' this row's number differs from the last written row's. For numbers 5, 5,
                        ' 6, the first 5 opens a voucher, the second 5 adds its entries to it, and
                        ' 6 opens a new one. Header fields therefore come from the opening row
                        ' alone.
                        If Not vch_No_Str = d_VchNumber Then
                            XML_String = XML_String & "<VOUCHER>" & vbCrLf
                            XML_String = XML_String & "<DATE>" & Only_Date & "</DATE>" & vbCrLf
                            ' PARTYNAME and PARTYLEDGERNAME use the PartyLedgerName cell as read.
                            ' The credit branches below assign the ledger name to
                            ' d_PartyLedgerName only after this header has been written.
                            XML_String = XML_String & "<PARTYNAME>" & d_PartyLedgerName & "</PARTYNAME>" & vbCrLf
                            XML_String = XML_String & "<ADDRESS>" & d_Address & "</ADDRESS>" & vbCrLf
                            XML_String = XML_String & "<NARRATION>" & d_Narration & "</NARRATION>" & vbCrLf
                            XML_String = XML_String & "<VOUCHERTYPENAME>" & d_VchType & "</VOUCHERTYPENAME>" & vbCrLf
                            XML_String = XML_String & "<VOUCHERNUMBER>" & d_VchNumber & "</VOUCHERNUMBER>" & vbCrLf
                            XML_String = XML_String & "<PARTYLEDGERNAME>" & d_PartyLedgerName & "</PARTYLEDGERNAME>" & vbCrLf
                            XML_String = XML_String & "<PARTYGSTIN>" & d_GSTIN & "</PARTYGSTIN>" & vbCrLf
                            XML_String = XML_String & "<GSTREGISTRATIONTYPE>" & d_GSTRegisterationType & "</GSTREGISTRATIONTYPE>" & vbCrLf
                            XML_String = XML_String & "<STATENAME>" & d_StateName & "</STATENAME>" & vbCrLf
                            XML_String = XML_String & "<COUNTRYOFRESIDENCE>" & d_Country & "</COUNTRYOFRESIDENCE>" & vbCrLf
                            XML_String = XML_String & "<PLACEOFSUPPLY>" & d_PlaceOfSupply & "</PLACEOFSUPPLY>" & vbCrLf
                            XML_String = XML_String & "<COSTCENTRENAME>" & d_CostCentre & "</COSTCENTRENAME>" & vbCrLf
                            XML_String = XML_String & "<BASICBUYERSSALESTAXNO>" & d_VATTinNo & "</BASICBUYERSSALESTAXNO>" & vbCrLf
                            XML_String = XML_String & "<BASICBUYERNAME>" & d_BuyerName & "</BASICBUYERNAME>" & vbCrLf
                            XML_String = XML_String & "<BUYERSPANNUMBER>" & d_PAN & "</BUYERSPANNUMBER>" & vbCrLf
                            XML_String = XML_String & "<BUYERSCSTNUMBER>" & d_CSTNo & "</BUYERSCSTNUMBER>" & vbCrLf
                            XML_String = XML_String & "<REFERENCE>" & d_SupplierInvoice & "</REFERENCE>" & vbCrLf
                            XML_String = XML_String & "<BASICDATETIMEOFINVOICE>" & d_SupplierDate & "</BASICDATETIMEOFINVOICE>" & vbCrLf
                            XML_String = XML_String & "<TAXADJUSTMENT>" & l_TaxAdj & "</TAXADJUSTMENT>" & vbCrLf
                            XML_String = XML_String & "<FBTPAYMENTTYPE>Default</FBTPAYMENTTYPE>" & vbCrLf
                            XML_String = XML_String & "<PERSISTEDVIEW>Accounting Voucher View</PERSISTEDVIEW>" & vbCrLf
                            XML_String = XML_String & "<EFFECTIVEDATE>" & Only_Date & "</EFFECTIVEDATE>" & vbCrLf
                            XML_String = XML_String & "<HASCASHFLOW>Yes</HASCASHFLOW>" & vbCrLf
                            XML_String = XML_String & "<ISVATDUTYPAID>Yes</ISVATDUTYPAID>" & vbCrLf

                        End If
                    Else
                        ' In this branch every row opens its own VOUCHER with the same header
                        ' fields, without comparing voucher numbers.
                        XML_String = XML_String & "<VOUCHER>" & vbCrLf
                        XML_String = XML_String & "<DATE>" & Only_Date & "</DATE>" & vbCrLf
                        XML_String = XML_String & "<PARTYNAME>" & d_PartyLedgerName & "</PARTYNAME>" & vbCrLf
                        XML_String = XML_String & "<ADDRESS>" & d_Address & "</ADDRESS>" & vbCrLf
                        XML_String = XML_String & "<NARRATION>" & d_Narration & "</NARRATION>" & vbCrLf
                        XML_String = XML_String & "<VOUCHERTYPENAME>" & d_VchType & "</VOUCHERTYPENAME>" & vbCrLf
                        XML_String = XML_String & "<VOUCHERNUMBER>" & d_VchNumber & "</VOUCHERNUMBER>" & vbCrLf
                        XML_String = XML_String & "<PARTYLEDGERNAME>" & d_PartyLedgerName & "</PARTYLEDGERNAME>" & vbCrLf
                        XML_String = XML_String & "<PARTYGSTIN>" & d_GSTIN & "</PARTYGSTIN>" & vbCrLf
                        XML_String = XML_String & "<GSTREGISTRATIONTYPE>" & d_GSTRegisterationType & "</GSTREGISTRATIONTYPE>" & vbCrLf
                        XML_String = XML_String & "<STATENAME>" & d_StateName & "</STATENAME>" & vbCrLf
                        XML_String = XML_String & "<COUNTRYOFRESIDENCE>" & d_Country & "</COUNTRYOFRESIDENCE>" & vbCrLf
                        XML_String = XML_String & "<PLACEOFSUPPLY>" & d_PlaceOfSupply & "</PLACEOFSUPPLY>" & vbCrLf
                        XML_String = XML_String & "<COSTCENTRENAME>" & d_CostCentre & "</COSTCENTRENAME>" & vbCrLf
                        XML_String = XML_String & "<BASICBUYERSSALESTAXNO>" & d_VATTinNo & "</BASICBUYERSSALESTAXNO>" & vbCrLf
                        XML_String = XML_String & "<BASICBUYERNAME>" & d_BuyerName & "</BASICBUYERNAME>" & vbCrLf
                        XML_String = XML_String & "<BUYERSPANNUMBER>" & d_PAN & "</BUYERSPANNUMBER>" & vbCrLf
                        XML_String = XML_String & "<BUYERSCSTNUMBER>" & d_CSTNo & "</BUYERSCSTNUMBER>" & vbCrLf
                        XML_String = XML_String & "<REFERENCE>" & d_SupplierInvoice & "</REFERENCE>" & vbCrLf
                        XML_String = XML_String & "<BASICDATETIMEOFINVOICE>" & d_SupplierDate & "</BASICDATETIMEOFINVOICE>" & vbCrLf
                        XML_String = XML_String & "<TAXADJUSTMENT>" & l_TaxAdj & "</TAXADJUSTMENT>" & vbCrLf
                        XML_String = XML_String & "<FBTPAYMENTTYPE>Default</FBTPAYMENTTYPE>" & vbCrLf
                        XML_String = XML_String & "<PERSISTEDVIEW>Accounting Voucher View</PERSISTEDVIEW>" & vbCrLf
                        XML_String = XML_String & "<EFFECTIVEDATE>" & Only_Date & "</EFFECTIVEDATE>" & vbCrLf
                        XML_String = XML_String & "<HASCASHFLOW>Yes</HASCASHFLOW>" & vbCrLf
                        XML_String = XML_String & "<ISVATDUTYPAID>Yes</ISVATDUTYPAID>" & vbCrLf
                    End If

                    '------------------------------------

                    Select Case d_VchType
                        ' Payment: a debit-only row gives a negative amount with ISDEEMEDPOSITIVE
                        ' Yes and ISPARTYLEDGER No, and a credit-only row gives a positive amount
                        ' with No and Yes. For Debit 500 and Credit 0, Actual_Paid_Amount is -500.
                        ' CStr of a Double is never empty, so each test is in effect a zero check.
                        ' When both sides are 0, both blocks run and the second wins, giving
                        ' amount 0. When both are non-zero, neither runs and the amount and flags
                        ' from an earlier row remain.
                        Case "Payment"

                            If CStr(Credit_Amount) = "" Or CStr(Credit_Amount) = "0" Then
                                Actual_Paid_Amount = -(Debit_Amount)
                                l_Add = "Yes"
                                COMPANY_GSTIN = "No"
                                d_IsAll = "No"
                            End If

                            '-----------------------------

                            If CStr(Debit_Amount) = "" Or CStr(Debit_Amount) = "0" Then

                                Actual_Paid_Amount = Credit_Amount
                                l_Add = "No"
                                d_PartyLedgerName = d_LedgerName
                                d_BankName = d_LedgerName
                                COMPANY_GSTIN = "Yes"
                                d_IsAll = "No"

                            End If

                            '----------------------------------------------------------
                            If Not d_LedgerName = BankName Then

                                ' A row whose ledger is not the form's BankName gets a plain
                                ' ledger entry flagged by l_Add. A row posted to the bank ledger
                                ' gets the entry with a BANKALLOCATIONS.LIST instead.
                                XML_String = XML_String & "<ALLLEDGERENTRIES.LIST>" & vbCrLf
                                XML_String = XML_String & "<LEDGERNAME>" & d_LedgerName & "</LEDGERNAME>" & vbCrLf
                                XML_String = XML_String & "<ISDEEMEDPOSITIVE>" & l_Add & "</ISDEEMEDPOSITIVE>" & vbCrLf
                                XML_String = XML_String & "<ISPARTYLEDGER>" & COMPANY_GSTIN & "</ISPARTYLEDGER>" & vbCrLf
                                ' The Double becomes text through the current culture, so a value
                                ' such as -1234.5 keeps a dot as decimal separator only in
                                ' cultures that use one.
                                XML_String = XML_String & "<AMOUNT>" & Actual_Paid_Amount & "</AMOUNT>" & vbCrLf

                                If Not l_Cheque_No = "" Then
                                    XML_String = XML_String & "<BILLALLOCATIONS.LIST>" & vbCrLf
                                    XML_String = XML_String & "<NAME>" & l_Cheque_No & "</NAME>" & vbCrLf
                                    XML_String = XML_String & "<BILLTYPE>New Ref</BILLTYPE>" & vbCrLf
                                    XML_String = XML_String & "<TDSDEDUCTEEISSPECIALRATE>No</TDSDEDUCTEEISSPECIALRATE>" & vbCrLf
                                    XML_String = XML_String & "<AMOUNT>" & Actual_Paid_Amount & "</AMOUNT>" & vbCrLf
                                    XML_String = XML_String & "</BILLALLOCATIONS.LIST>" & vbCrLf
                                End If
                                XML_String = XML_String & "<LEDGERFROMITEM>No</LEDGERFROMITEM>" & vbCrLf

                                XML_String = XML_String & "</ALLLEDGERENTRIES.LIST>" & vbCrLf
                            Else    'BANK allocation
                                ' Bank entry: ISDEEMEDPOSITIVE comes from d_IsAll, which both
                                ' Payment branches set to No, and the allocation repeats the same
                                ' signed amount.
                                XML_String = XML_String & "<ALLLEDGERENTRIES.LIST>" & vbCrLf
                                XML_String = XML_String & "<LEDGERNAME>" & BankName & "</LEDGERNAME>" & vbCrLf
                                XML_String = XML_String & "<ISDEEMEDPOSITIVE>" & d_IsAll & "</ISDEEMEDPOSITIVE>" & vbCrLf
                                XML_String = XML_String & "<ISPARTYLEDGER>" & COMPANY_GSTIN & "</ISPARTYLEDGER>" & vbCrLf
                                XML_String = XML_String & "<AMOUNT>" & Actual_Paid_Amount & "</AMOUNT>" & vbCrLf

                                XML_String = XML_String & "<BANKALLOCATIONS.LIST>" & vbCrLf
                                XML_String = XML_String & "<DATE>" & Only_Date & "</DATE>" & vbCrLf
                                XML_String = XML_String & "<INSTRUMENTDATE>" & l_Value_Date & "</INSTRUMENTDATE>" & vbCrLf
                                ' NAME joins the cheque number, a space and d_ValueDate in VB's
                                ' default date-to-text form for the current culture, whereas
                                ' INSTRUMENTDATE uses the yyyyMMdd text in l_Value_Date.
                                XML_String = XML_String & "<NAME>" & d_ChequeNo & " " & d_ValueDate & "</NAME>" & vbCrLf
                                XML_String = XML_String & "<TRANSACTIONTYPE>" & d_TransType & "</TRANSACTIONTYPE>" & vbCrLf
                                XML_String = XML_String & "<PAYMENTFAVOURING>" & d_LedgerName & "</PAYMENTFAVOURING>" & vbCrLf
                                XML_String = XML_String & "<INSTRUMENTNUMBER>" & d_ChequeNo & "</INSTRUMENTNUMBER>" & vbCrLf
                                XML_String = XML_String & "<BANKERSDATE>" & d_ValueDate & "</BANKERSDATE>" & vbCrLf
                                XML_String = XML_String & "<PAYMENTMODE>Transacted</PAYMENTMODE>" & vbCrLf
                                XML_String = XML_String & "<BANKPARTYNAME>" & d_LedgerName & "</BANKPARTYNAME>" & vbCrLf
                                XML_String = XML_String & "<AMOUNT>" & Actual_Paid_Amount & "</AMOUNT>" & vbCrLf
                                XML_String = XML_String & "</BANKALLOCATIONS.LIST>" & vbCrLf
                                XML_String = XML_String & "</ALLLEDGERENTRIES.LIST>" & vbCrLf
                            End If
                            '----------------------------------------------------------

                        Case "Receipt"
                            ' Receipt matches Payment for the amount and for l_Add, but
                            ' ISPARTYLEDGER is Yes on debit rows and No on credit rows. d_IsAll is
                            ' Yes on both sides, so the bank entry is marked deemed positive.
                            If CStr(Credit_Amount) = "" Or CStr(Credit_Amount) = "0" Then
                                Actual_Paid_Amount = -(Debit_Amount)
                                l_Add = "Yes"
                                COMPANY_GSTIN = "Yes"
                                d_IsAll = "Yes"
                            End If

                            '-----------------------------

                            If CStr(Debit_Amount) = "" Or CStr(Debit_Amount) = "0" Then
                                Actual_Paid_Amount = Credit_Amount
                                l_Add = "No"
                                d_PartyLedgerName = d_LedgerName
                                d_BankName = d_LedgerName
                                COMPANY_GSTIN = "No"
                                d_IsAll = "Yes"
                            End If

                            '----------------------------------------------------------
                            If Not d_LedgerName = BankName Then
                                XML_String = XML_String & "<ALLLEDGERENTRIES.LIST>" & vbCrLf
                                XML_String = XML_String & "<LEDGERNAME>" & d_LedgerName & "</LEDGERNAME>" & vbCrLf
                                XML_String = XML_String & "<ISDEEMEDPOSITIVE>" & l_Add & "</ISDEEMEDPOSITIVE>" & vbCrLf
                                XML_String = XML_String & "<ISPARTYLEDGER>" & COMPANY_GSTIN & "</ISPARTYLEDGER>" & vbCrLf
                                XML_String = XML_String & "<AMOUNT>" & Actual_Paid_Amount & "</AMOUNT>" & vbCrLf

                                If Not l_Cheque_No = "" Then
                                    XML_String = XML_String & "<BILLALLOCATIONS.LIST>" & vbCrLf
                                    XML_String = XML_String & "<NAME>" & l_Cheque_No & "</NAME>" & vbCrLf
                                    XML_String = XML_String & "<BILLTYPE>New Ref</BILLTYPE>" & vbCrLf
                                    XML_String = XML_String & "<TDSDEDUCTEEISSPECIALRATE>No</TDSDEDUCTEEISSPECIALRATE>" & vbCrLf
                                    XML_String = XML_String & "<AMOUNT>" & Actual_Paid_Amount & "</AMOUNT>" & vbCrLf
                                    XML_String = XML_String & "</BILLALLOCATIONS.LIST>" & vbCrLf
                                End If

                                XML_String = XML_String & "<LEDGERFROMITEM>No</LEDGERFROMITEM>" & vbCrLf
                                XML_String = XML_String & "</ALLLEDGERENTRIES.LIST>" & vbCrLf
                            Else
                                ' Bank side of a receipt, laid out like the Payment bank entry;
                                ' only the flags set above differ.
                                XML_String = XML_String & "<ALLLEDGERENTRIES.LIST>" & vbCrLf
                                XML_String = XML_String & "<LEDGERNAME>" & BankName & "</LEDGERNAME>" & vbCrLf
                                XML_String = XML_String & "<ISDEEMEDPOSITIVE>" & d_IsAll & "</ISDEEMEDPOSITIVE>" & vbCrLf
                                XML_String = XML_String & "<ISPARTYLEDGER>" & COMPANY_GSTIN & "</ISPARTYLEDGER>" & vbCrLf
                                XML_String = XML_String & "<AMOUNT>" & Actual_Paid_Amount & "</AMOUNT>" & vbCrLf

                                XML_String = XML_String & "<BANKALLOCATIONS.LIST>" & vbCrLf
                                XML_String = XML_String & "<DATE>" & Only_Date & "</DATE>" & vbCrLf
                                XML_String = XML_String & "<INSTRUMENTDATE>" & l_Value_Date & "</INSTRUMENTDATE>" & vbCrLf
                                XML_String = XML_String & "<NAME>" & d_ChequeNo & " " & d_ValueDate & "</NAME>" & vbCrLf
                                XML_String = XML_String & "<TRANSACTIONTYPE>" & d_TransType & "</TRANSACTIONTYPE>" & vbCrLf
                                XML_String = XML_String & "<PAYMENTFAVOURING>" & d_LedgerName & "</PAYMENTFAVOURING>" & vbCrLf
                                XML_String = XML_String & "<INSTRUMENTNUMBER>" & d_ChequeNo & "</INSTRUMENTNUMBER>" & vbCrLf
                                XML_String = XML_String & "<BANKERSDATE>" & d_ValueDate & "</BANKERSDATE>" & vbCrLf
                                XML_String = XML_String & "<PAYMENTMODE>Transacted</PAYMENTMODE>" & vbCrLf
                                XML_String = XML_String & "<BANKPARTYNAME>" & d_LedgerName & "</BANKPARTYNAME>" & vbCrLf
                                XML_String = XML_String & "<AMOUNT>" & Actual_Paid_Amount & "</AMOUNT>" & vbCrLf
                                XML_String = XML_String & "</BANKALLOCATIONS.LIST>" & vbCrLf
                                XML_String = XML_String & "</ALLLEDGERENTRIES.LIST>" & vbCrLf
                            End If
                            '----------------------------------------------------------


                        Case "Contra"

                            ' Contra tests the credit side first, so BANK_NAME below captures
                            ' d_BankName after a credit row has replaced it with that row's own
                            ' ledger. A debit row leaves d_BankName as the ledger of the most
                            ' recent credit row, or BankName if none came before. A credit of 800
                            ' posts 800 with ISDEEMEDPOSITIVE No.
                            If CStr(Debit_Amount) = "" Or CStr(Debit_Amount) = "0" Then
                                Actual_Paid_Amount = Credit_Amount
                                l_Add = "No"
                                d_BankName = d_LedgerName
                                d_PartyLedgerName = d_LedgerName
                                COMPANY_GSTIN = "Yes"
                            End If

                            '----------------------------------------------------------
                            Dim BANK_NAME As String = d_BankName
                            '---------------------------------------------------------
                            If CStr(Credit_Amount) = "" Or CStr(Credit_Amount) = "0" Then
                                ' Debit side: the amount is negated, so Debit 800 gives -800 with
                                ' ISDEEMEDPOSITIVE Yes; ISPARTYLEDGER is Yes on both sides for
                                ' Contra.
                                Actual_Paid_Amount = -(Debit_Amount)
                                l_Add = "Yes"
                                COMPANY_GSTIN = "Yes"
                            End If
                            '-----------------------------
                            If Not d_BankName = "" Then

                                ' With a non-empty d_BankName the entry is posted to that ledger
                                ' rather than the row's own ledger. The two are the same on credit
                                ' rows but can differ on debit rows.
                                XML_String = XML_String & "<ALLLEDGERENTRIES.LIST>" & vbCrLf
                                XML_String = XML_String & "<LEDGERNAME>" & d_BankName & "</LEDGERNAME>" & vbCrLf
                                XML_String = XML_String & "<ISDEEMEDPOSITIVE>" & l_Add & "</ISDEEMEDPOSITIVE>" & vbCrLf
                                XML_String = XML_String & "<ISPARTYLEDGER>" & COMPANY_GSTIN & "</ISPARTYLEDGER>" & vbCrLf
                                XML_String = XML_String & "<AMOUNT>" & Actual_Paid_Amount & "</AMOUNT>" & vbCrLf
                                XML_String = XML_String & "<ISLASTDEEMEDPOSITIVE>No</ISLASTDEEMEDPOSITIVE>" & vbCrLf

                                XML_String = XML_String & "<BANKALLOCATIONS.LIST>" & vbCrLf
                                XML_String = XML_String & "<DATE>" & Only_Date & "</DATE>" & vbCrLf
                                XML_String = XML_String & "<NAME>" & d_ChequeNo & " " & d_ValueDate & "</NAME>" & vbCrLf
                                XML_String = XML_String & "<TRANSACTIONTYPE>" & d_TransType & "</TRANSACTIONTYPE>" & vbCrLf
                                XML_String = XML_String & "<PAYMENTMODE>Transacted</PAYMENTMODE>" & vbCrLf
                                XML_String = XML_String & "<AMOUNT>" & Actual_Paid_Amount & "</AMOUNT>" & vbCrLf
                                XML_String = XML_String & "</BANKALLOCATIONS.LIST>" & vbCrLf
                                XML_String = XML_String & "</ALLLEDGERENTRIES.LIST>" & vbCrLf

                            Else
                                ' Reached only when d_BankName is empty or Nothing, since VB
                                ' compares Nothing as equal to an empty string. That means
                                ' BankName was empty and no earlier credit row had set a ledger,
                                ' and BANKNAME is written from that same empty value.
                                XML_String = XML_String & "<ALLLEDGERENTRIES.LIST>" & vbCrLf
                                XML_String = XML_String & "<LEDGERNAME>" & d_LedgerName & "</LEDGERNAME>" & vbCrLf
                                XML_String = XML_String & "<ISDEEMEDPOSITIVE>" & l_Add & "</ISDEEMEDPOSITIVE>" & vbCrLf
                                XML_String = XML_String & "<ISPARTYLEDGER>" & COMPANY_GSTIN & "</ISPARTYLEDGER>" & vbCrLf
                                XML_String = XML_String & "<AMOUNT>" & Actual_Paid_Amount & "</AMOUNT>" & vbCrLf

                                XML_String = XML_String & "<ISLASTDEEMEDPOSITIVE>Yes</ISLASTDEEMEDPOSITIVE>" & vbCrLf

                                XML_String = XML_String & "<BANKALLOCATIONS.LIST>" & vbCrLf
                                XML_String = XML_String & "<DATE>" & Only_Date & "</DATE>" & vbCrLf
                                XML_String = XML_String & "<NAME>" & d_ChequeNo & " " & d_ValueDate & "</NAME>" & vbCrLf
                                XML_String = XML_String & "<TRANSACTIONTYPE>" & d_TransType & "</TRANSACTIONTYPE>" & vbCrLf
                                XML_String = XML_String & "<PAYMENTMODE>Transacted</PAYMENTMODE>" & vbCrLf
                                XML_String = XML_String & "<BANKNAME>" & BANK_NAME & "</BANKNAME>" & vbCrLf
                                XML_String = XML_String & "<AMOUNT>" & Actual_Paid_Amount & "</AMOUNT>" & vbCrLf
                                XML_String = XML_String & "</BANKALLOCATIONS.LIST>" & vbCrLf
                                XML_String = XML_String & "</ALLLEDGERENTRIES.LIST>" & vbCrLf

                            End If

                        ' Any other voucher type still opened or continued the VOUCHER above and
                        ' gets its closing tag below, but no ledger entries.
                        Case Else


                    End Select

                    '----------------------------------------------------------

                    vch_No_Str = d_VchNumber
                    ' vch_No_Str has just been set to this row's number, so the voucher is closed
                    ' when the next grid row's number differs from it. With 5, 5, 6 the first 5
                    ' stays open, the second 5 closes it, and 6 closes its own.
                    If Not vch_No_Str = vch_No_Str1 Then
                        XML_String = XML_String & " </VOUCHER>" & vbCrLf
                    End If

                End If

            Next


            '*************************************

            '-----------------------------------------------
            If XML_String = "" Then
                '-----------------------------------------
                Call EndPrb()
                ' Shown when no row passed the required-field check, leaving nothing to put inside
                ' the envelope.
                MessageBox.Show("Cells cannot be empty.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End If
            ' Header and vouchers are joined, then the closing tags are appended in the reverse
            ' order of the openings in Header.
            AllData = Header & XML_String
            AllData = AllData & "</TALLYMESSAGE>" & vbCrLf
            AllData = AllData & "</DATA>" & vbCrLf
            AllData = AllData & "</BODY>" & vbCrLf
            AllData = AllData & "</ENVELOPE>"
            '=====================================
            If rb_NewWorkbook.Checked Then
                ' File.WriteAllText would replace an existing file, so an existing path is refused
                ' with a message and the method returns. When rb_NewWorkbook is unchecked, this
                ' method writes the built XML nowhere.
                If Not System.IO.File.Exists(xmlpath) Then
                    System.IO.File.WriteAllText(xmlpath, AllData)
                    Call EndPrb()
                    MessageBox.Show("Bank Statements are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    Call EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If
            Call EndPrb()
            ' Turns the host application's alerts and screen updating back on.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True


        Catch ex As Exception

            ' Any exception not swallowed by a per-field Try ends the import here with no message
            ' and no EndPrb call, but alerts and screen updating are still turned back on.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub

End Class
