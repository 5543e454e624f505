' Turns the rows of dgv_PreviewData into one Tally XML import and saves it to xmlpath. The form's
' BankName decides which ledger rows carry bank allocation details. A single pass over the grid
' reads each row's cells into locals and escapes them for XML. It then appends voucher headers,
' ledger entries and closing tags to IncriPrcs, while PrevVchNo and a lookahead at the next row's
' VchNumber decide where each voucher starts and ends. Only after the pass is IncriPrcs wrapped in
' the envelope and written, and only when rb_NewWorkbook is checked and no file exists at xmlpath.
' Every exit calls GlobalVariable1.EndPrb, and the normal end and the error handler also turn the
' add-in's Excel alerts and screen updating back on.
Imports Microsoft.Office.Interop
Imports PRISAREX_GRD
Imports Microsoft.VisualStudio.Tools.Applications.Runtime.RuntimeHostItemProvider.Factories
Imports PRISAREX_PF.SRV_REP_PRISAREX_PF

Partial Public Class Frm_PreviewSalary
    Inherits System.Windows.Forms.Form

    ' '''
    ' Import Bank Statements to Tally from Datatable
    ' '''
    Protected Sub import_BankStatements_From_DataTable_to_Tally()
        ' Builds one Tally XML import from every row of dgv_PreviewData and saves it to xmlpath.
        ' Adjacent rows that share a VchNumber become one voucher. Payment, Receipt and Contra
        ' rows get ledger entries with sign, party and bank details.
        Dim incrprcs As Double
        ' Everything that builds and writes the file sits inside this Try, so a failure the
        ' per-cell handlers don't catch, such as an error while writing the file, ends in the
        ' handler at the bottom and does not reach the caller.
        Try
            ' These locals hold one row's cell values and are cleared at the start of each pass.
            ' BnkName is the exception: it is set once before the loop and keeps its value across
            ' rows.
            Dim LedName As String
            Dim TrDate As String
            Dim vchtype As String
            Dim AllRows As String
            Dim BnkName As String
            Dim ParLed As String
            Dim ChequeNo As String
            Dim LedgerWiseNarr As String
            Dim TransType As String
            Dim PartyLedgerName As String
            Dim Address As String
            Dim Country As String
            Dim StateName As String
            Dim GSTIN As String
            Dim PAN As String
            Dim CSTNo As String
            Dim BuyerName As String
            Dim VatTinSection As String
            Dim State As String
            Dim CostCentre As String
            Dim SupplierDate As String
            Dim InstTranDate As String
            Dim SupplierInvoice As String
            Dim IsAdvanceReceipt As String
            Dim GSTRegistrationType As String

            ' '''
            ' Variable Which Store Data From Design Table To TallyAl
            ' '''
            Dim vchrno As String = Nothing
            ' amount, IsDebit and IsDeemedPositive are not part of the per-row reset. They change
            ' only in the sign checks inside the Select Case, so a row whose Debit and Credit are
            ' both non-zero keeps the previous row's values for them.
            Dim Debit As Double = 1
            Dim narr As String = Nothing
            Dim lebwisnarr As String = Nothing
            Dim Credit As Double = 1
            Dim amount As Double = 1
            Dim IsDebit As String = Nothing
            Dim IsDeemedPositive As String = Nothing

            Dim TrDFSate As Date = Nothing
            Dim InstDFSate As Date = Nothing
            Dim IsAdvanceVch As String = Nothing
            Dim InstTranDFSate As Date = Nothing

            Dim VchCount As Integer
            ' IncriPrcs collects only voucher XML and is kept apart from the envelope in AllRows.
            ' That way the emptiness test after the loop is not affected by the header text
            ' already built.
            Dim IncriPrcs As String = ""

            ' The envelope is opened here and closed after the loop, and all vouchers go into a
            ' single TALLYMESSAGE.
            AllRows = "<ENVELOPE>" & vbCrLf
            ' The header asks for a data import with the ID Vouchers. These lines are fixed text
            ' and never depend on the grid's contents.
            AllRows = AllRows & "<HEADER>" & vbCrLf
            AllRows = AllRows & "<VERSION>1</VERSION>" & vbCrLf
            AllRows = AllRows & "<TALLYREQUEST>Import</TALLYREQUEST>" & vbCrLf
            AllRows = AllRows & "<TYPE>Data</TYPE>" & vbCrLf
            AllRows = AllRows & "<ID>Vouchers</ID>" & vbCrLf
            AllRows = AllRows & "</HEADER>" & vbCrLf
            AllRows = AllRows & "<BODY>" & vbCrLf
            AllRows = AllRows & "<DESC>" & vbCrLf
            AllRows = AllRows & "<STATICVARIABLES>" & vbCrLf
            AllRows = AllRows & "<IMPORTDUPS>@@DUPIGNORECOMBINE</IMPORTDUPS>" & vbCrLf
            AllRows = AllRows & "</STATICVARIABLES>" & vbCrLf
            AllRows = AllRows & "</DESC>" & vbCrLf
            AllRows = AllRows & "<DATA>" & vbCrLf
            AllRows = AllRows & "<TALLYMESSAGE>" & vbCrLf

            ' VB compares a Nothing string as equal to "", so on the first accepted row a voucher
            ' header is opened only when that row's VchNumber is not empty.
            Dim PrevVchNo As String = Nothing
            Dim PrevCertNo_SecondRow As String = Nothing
            ' Starts as the form's BankName and is changed only by credit-side rows, never by the
            ' per-row reset below.
            BnkName = BankName

            ' The loop walks every grid row by index, including any placeholder row for new
            ' entries. Such a row has an empty TrDate, so the date read below throws and the row
            ' is dropped.
            For VchCount = 0 To dgv_PreviewData.Rows.Count - 1

                ' Clearing each field first means a cell that fails to read leaves an empty string
                ' or zero, not the value left over from the previous row.
                narr = ""
                LedName = ""
                vchtype = ""
                vchrno = ""
                ' Reset on every row so that a failed lookahead on the last row leaves this empty
                ' instead of keeping the previous row's next number.
                PrevCertNo_SecondRow = ""
                Debit = 0
                Credit = 0
                ParLed = ""
                ChequeNo = ""
                LedgerWiseNarr = ""
                TransType = ""
                TrDate = ""
                IsAdvanceReceipt = ""
                PartyLedgerName = ""
                VatTinSection = ""
                CSTNo = ""
                CostCentre = ""
                BuyerName = ""
                GSTRegistrationType = ""
                GSTIN = ""
                PAN = ""
                Address = ""
                StateName = ""
                Country = ""
                State = ""
                SupplierInvoice = ""
                SupplierDate = ""
                InstTranDate = ""
                ' InstDFSate goes back to the default Date. That default's string form is what the
                ' bank entries print in NAME and BANKERSDATE when ValueDate is missing or not a
                ' date.
                InstDFSate = Nothing

                ' CDate reads the cell text in the current culture's date order.
                Try
                    TrDFSate = CDate(dgv_PreviewData.Rows(VchCount).Cells("TrDate").Value.ToString())
                Catch ex As Exception
                    ' A row whose TrDate is missing, empty or not a date is dropped here, before
                    ' any other cell is read. It changes neither PrevVchNo nor the open voucher.
                    ' TrDFSate is not reset because it is either overwritten or the row is
                    ' abandoned.
                    Continue For
                End Try

                ' When this formatting succeeds, TrDate is never empty, so the TrDate test in the
                ' row check fails only if this block throws.
                Try
                    ' Builds YYYYMMDD with a zero-padded month and day, so month 3 and day 7 give
                    ' the four-digit year followed by "0307".
                    Dim PrsTrDate As String = TrDFSate.Year.ToString()
                    Dim PrsTrMonth As String = TrDFSate.Month.ToString()
                    Dim PrsTrDay As String = TrDFSate.Day.ToString()
                    If Len(PrsTrMonth) = 1 Then
                        TrDate = PrsTrDate & "0" & PrsTrMonth
                    Else : TrDate = PrsTrDate & PrsTrMonth
                    End If

                    If Len(PrsTrDay) = 1 Then
                        TrDate = TrDate & "0" & PrsTrDay
                    Else : TrDate = TrDate & PrsTrDay
                    End If

                Catch ex As Exception

                End Try


                Try
                    ' Each cell is read in its own Try. A missing column or a Nothing value
                    ' throws, which leaves only that field at its per-row default.
                    LedName = dgv_PreviewData.Rows(VchCount).Cells("Led_Name").Value.ToString()
                Catch ex As Exception

                End Try
                Try
                    vchtype = dgv_PreviewData.Rows(VchCount).Cells("VchType").Value.ToString()
                Catch ex As Exception

                End Try
                Try
                    vchrno = dgv_PreviewData.Rows(VchCount).Cells("VchNumber").Value.ToString()
                Catch ex As Exception

                End Try
                Try
                    ' The lookahead takes the next grid row's VchNumber whatever that row holds,
                    ' even a row that is later dropped for a bad date or missing fields. vchrno is
                    ' never escaped, so both sides of the closing test compare raw cell text.
                    PrevCertNo_SecondRow = dgv_PreviewData.Rows(VchCount + 1).Cells("VchNumber").Value.ToString()
                Catch ex As Exception

                End Try
                Try
                    ' The text is converted to Double implicitly. Non-numeric text throws and
                    ' leaves the value at the 0 set above.
                    Debit = dgv_PreviewData.Rows(VchCount).Cells("Debit").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    Credit = dgv_PreviewData.Rows(VchCount).Cells("Credit").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    ' TransType reaches the output only inside BANKALLOCATIONS.LIST, so on a plain
                    ' ledger entry it has no effect.
                    TransType = dgv_PreviewData.Rows(VchCount).Cells("TransType").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    narr = dgv_PreviewData.Rows(VchCount).Cells("Narration").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    ' LedgerWiseNarr is used only for Payment and Receipt entries of ledgers other
                    ' than BankName. Contra rows and bank entries ignore it.
                    LedgerWiseNarr = dgv_PreviewData.Rows(VchCount).Cells("LedgerWiseNarration").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    ' If ValueDate is empty or can't be parsed, CDate throws and InstTranDate
                    ' stays empty, so INSTRUMENTDATE is written as an empty element.
                    InstDFSate = CDate(dgv_PreviewData.Rows(VchCount).Cells("ValueDate").Value.ToString)
                    ' Comparing with Nothing tests against the default Date, so an unset value
                    ' skips the formatting.
                    If InstDFSate <> Nothing Then
                        Dim PrsTrDate As String = InstDFSate.Year.ToString()
                        Dim PrsTrMonth As String = InstDFSate.Month.ToString()
                        Dim PrsTrDay As String = InstDFSate.Day.ToString()
                        If Len(PrsTrMonth) = 1 Then
                            InstTranDate = PrsTrDate & "0" & PrsTrMonth
                        Else : InstTranDate = PrsTrDate & PrsTrMonth
                        End If

                        If Len(PrsTrDay) = 1 Then
                            InstTranDate = InstTranDate & "0" & PrsTrDay
                        Else : InstTranDate = InstTranDate & PrsTrDay
                        End If
                    End If
                Catch ex As Exception

                End Try
                Try
                    ' Like TransType, ChequeNo appears only in bank allocations, where it fills
                    ' NAME together with the ValueDate and, for Payment and Receipt, also
                    ' INSTRUMENTNUMBER.
                    ChequeNo = dgv_PreviewData.Rows(VchCount).Cells("ChequeNo").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    ' PartyLedgerName from this column fills both PARTYNAME and PARTYLEDGERNAME in
                    ' the header, so only the value on the voucher's first row matters.
                    PartyLedgerName = dgv_PreviewData.Rows(VchCount).Cells("PartyLedgerName").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    Address = dgv_PreviewData.Rows(VchCount).Cells("Address").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    StateName = dgv_PreviewData.Rows(VchCount).Cells("StateName").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    Country = dgv_PreviewData.Rows(VchCount).Cells("Country").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    GSTIN = dgv_PreviewData.Rows(VchCount).Cells("GSTIN").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    PAN = dgv_PreviewData.Rows(VchCount).Cells("PAN").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    ' The PlaceOfSupply column goes into State and is written as PLACEOFSUPPLY.
                    ' The StateName column is separate and fills STATENAME.
                    State = dgv_PreviewData.Rows(VchCount).Cells("PlaceOfSupply").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    CSTNo = dgv_PreviewData.Rows(VchCount).Cells("CSTNo").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    ' The VATTinNo column is written as BASICBUYERSSALESTAXNO in the voucher
                    ' header.
                    VatTinSection = dgv_PreviewData.Rows(VchCount).Cells("VATTinNo").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    ' Cost centre is written once per voucher as COSTCENTRENAME in the header, not
                    ' per ledger entry.
                    CostCentre = dgv_PreviewData.Rows(VchCount).Cells("CostCentre").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    ' ToShortDateString is called late-bound on the cell value, so it works only
                    ' when the cell holds a Date. Text throws here and SupplierDate stays empty.
                    SupplierDate = dgv_PreviewData.Rows(VchCount).Cells("SupplierDate").Value.ToShortDateString
                    ' The short date text is parsed back with CDate in the same culture. It is
                    ' then replaced below by the YYYYMMDD form, which is what
                    ' BASICDATETIMEOFINVOICE receives.
                    InstTranDFSate = CDate(SupplierDate)
                    If InstTranDFSate <> Nothing Then
                        Dim PrsTrDate As String = InstTranDFSate.Year.ToString()
                        Dim PrsTrMonth As String = InstTranDFSate.Month.ToString()
                        Dim PrsTrDay As String = InstTranDFSate.Day.ToString()
                        If Len(PrsTrMonth) = 1 Then
                            SupplierDate = PrsTrDate & "0" & PrsTrMonth
                        Else : SupplierDate = PrsTrDate & PrsTrMonth
                        End If

                        If Len(PrsTrDay) = 1 Then
                            SupplierDate = SupplierDate & "0" & PrsTrDay
                        Else : SupplierDate = SupplierDate & PrsTrDay
                        End If
                    End If
                Catch ex As Exception

                End Try
                Try
                    ' The supplier invoice becomes the header's REFERENCE element.
                    SupplierInvoice = dgv_PreviewData.Rows(VchCount).Cells("SupplierInvoice").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    IsAdvanceReceipt = dgv_PreviewData.Rows(VchCount).Cells("IsAdvanceReceipt").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    ' Assigned without ToString, so a DBNull value fails the conversion and leaves
                    ' the field empty.
                    GSTRegistrationType = dgv_PreviewData.Rows(VchCount).Cells("GSTRegisterationType").Value
                Catch ex As Exception

                End Try
                Try
                    BuyerName = dgv_PreviewData.Rows(VchCount).Cells("BuyerName").Value.ToString
                Catch ex As Exception

                End Try

                ' '''
                ' Replace special symbol in import (XML)
                ' '''
                narr = narr.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
                ' The narration, ledger name, voucher type and transaction type are escaped here.
                ' Party, address, tax and cheque fields are escaped after the quotes below.
                LedName = LedName.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
                vchtype = vchtype.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
                TransType = TransType.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")

                ' Ampersands are replaced first. Doing the quotes first would turn each "&quot;"
                ' into "&amp;quot;".
                narr = narr.Replace("""", "&quot;")
                LedName = LedName.Replace("""", "&quot;")
                vchtype = vchtype.Replace("""", "&quot;")
                TransType = TransType.Replace("""", "&quot;")

                ' These fields appear only as element content, where quotes need no escaping, so
                ' EscapeXmlText handles just &, < and >. It also passes a Nothing value through
                ' unchanged, which matters for GSTRegistrationType.
                PartyLedgerName = EscapeXmlText(PartyLedgerName)
                Address = EscapeXmlText(Address)
                StateName = EscapeXmlText(StateName)
                Country = EscapeXmlText(Country)
                GSTIN = EscapeXmlText(GSTIN)
                PAN = EscapeXmlText(PAN)
                State = EscapeXmlText(State)
                CSTNo = EscapeXmlText(CSTNo)
                VatTinSection = EscapeXmlText(VatTinSection)
                CostCentre = EscapeXmlText(CostCentre)
                BuyerName = EscapeXmlText(BuyerName)
                SupplierInvoice = EscapeXmlText(SupplierInvoice)
                ChequeNo = EscapeXmlText(ChequeNo)
                GSTRegistrationType = EscapeXmlText(GSTRegistrationType)
                LedgerWiseNarr = EscapeXmlText(LedgerWiseNarr)

                ' The comparison ignores case. Any value other than "yes" leaves TAXADJUSTMENT
                ' empty.
                If LCase(IsAdvanceReceipt) = LCase("Yes") Then
                    ' This text becomes the TAXADJUSTMENT value in the voucher header, which is
                    ' written only when a voucher opens. A later row of the same voucher can't
                    ' change it.
                    IsAdvanceVch = "Advance Receipt"
                Else
                    ' Nothing concatenates as an empty string, so the TAXADJUSTMENT tag is still
                    ' written, just with no content.
                    IsAdvanceVch = Nothing
                End If

                ' Rows without a voucher type or ledger name are skipped entirely; they neither
                ' open nor close a voucher.
                If vchtype <> "" And LedName <> "" And TrDate <> "" And (Debit <> 0 Or Credit <> 0) Then
                    If Not incrprcs = 2 Then
                        ' A header is written only for the first row of a run sharing one
                        ' VchNumber. Later rows in the run add ledger entries to the same open
                        ' voucher, so party, address, narration and tax fields come from the first
                        ' row only. Numbers 7, 7, 8 give two vouchers, the first with two entries.
                        If PrevVchNo <> vchrno Then
                            ' The opening tag starts a voucher that stays open through further
                            ' rows with this number. It is closed by the lookahead test after this
                            ' row's ledger entry is appended.
                            IncriPrcs = IncriPrcs & "<VOUCHER>" & vbCrLf
                            ' DATE and EFFECTIVEDATE both take the row's YYYYMMDD transaction
                            ' date.
                            IncriPrcs = IncriPrcs & "<DATE>" & TrDate & "</DATE>" & vbCrLf
                            IncriPrcs = IncriPrcs & "<PARTYNAME>" & PartyLedgerName & "</PARTYNAME>" & vbCrLf
                            IncriPrcs = IncriPrcs & "<ADDRESS>" & Address & "</ADDRESS>" & vbCrLf
                            IncriPrcs = IncriPrcs & "<NARRATION>" & narr & "</NARRATION>" & vbCrLf
                            IncriPrcs = IncriPrcs & "<VOUCHERTYPENAME>" & vchtype & "</VOUCHERTYPENAME>" & vbCrLf
                            IncriPrcs = IncriPrcs & "<VOUCHERNUMBER>" & vchrno & "</VOUCHERNUMBER>" & vbCrLf
                            IncriPrcs = IncriPrcs & "<PARTYLEDGERNAME>" & PartyLedgerName & "</PARTYLEDGERNAME>" & vbCrLf
                            IncriPrcs = IncriPrcs & "<PARTYGSTIN>" & GSTIN & "</PARTYGSTIN>" & vbCrLf
                            IncriPrcs = IncriPrcs & "<GSTREGISTRATIONTYPE>" & GSTRegistrationType & "</GSTREGISTRATIONTYPE>" & vbCrLf
                            IncriPrcs = IncriPrcs & "<STATENAME>" & StateName & "</STATENAME>" & vbCrLf
                            IncriPrcs = IncriPrcs & "<COUNTRYOFRESIDENCE>" & Country & "</COUNTRYOFRESIDENCE>" & vbCrLf
                            IncriPrcs = IncriPrcs & "<PLACEOFSUPPLY>" & State & "</PLACEOFSUPPLY>" & vbCrLf
                            IncriPrcs = IncriPrcs & "<COSTCENTRENAME>" & CostCentre & "</COSTCENTRENAME>" & vbCrLf
                            IncriPrcs = IncriPrcs & "<BASICBUYERSSALESTAXNO>" & VatTinSection & "</BASICBUYERSSALESTAXNO>" & vbCrLf
                            IncriPrcs = IncriPrcs & "<BASICBUYERNAME>" & BuyerName & "</BASICBUYERNAME>" & vbCrLf
                            IncriPrcs = IncriPrcs & "<BUYERSPANNUMBER>" & PAN & "</BUYERSPANNUMBER>" & vbCrLf
                            IncriPrcs = IncriPrcs & "<BUYERSCSTNUMBER>" & CSTNo & "</BUYERSCSTNUMBER>" & vbCrLf
                            IncriPrcs = IncriPrcs & "<REFERENCE>" & SupplierInvoice & "</REFERENCE>" & vbCrLf
                            ' Empty when the SupplierDate cell did not hold a Date; otherwise the
                            ' YYYYMMDD form built above.
                            IncriPrcs = IncriPrcs & "<BASICDATETIMEOFINVOICE>" & SupplierDate & "</BASICDATETIMEOFINVOICE>" & vbCrLf
                            IncriPrcs = IncriPrcs & "<TAXADJUSTMENT>" & IsAdvanceVch & "</TAXADJUSTMENT>" & vbCrLf
                            ' The remaining header elements are fixed values, written the same way
                            ' for every voucher whatever its type.
                            IncriPrcs = IncriPrcs & "<FBTPAYMENTTYPE>Default</FBTPAYMENTTYPE>" & vbCrLf
                            IncriPrcs = IncriPrcs & "<PERSISTEDVIEW>Accounting Voucher View</PERSISTEDVIEW>" & vbCrLf
                            IncriPrcs = IncriPrcs & "<EFFECTIVEDATE>" & TrDate & "</EFFECTIVEDATE>" & vbCrLf
                            IncriPrcs = IncriPrcs & "<HASCASHFLOW>Yes</HASCASHFLOW>" & vbCrLf
                            IncriPrcs = IncriPrcs & "<ISVATDUTYPAID>Yes</ISVATDUTYPAID>" & vbCrLf
                        End If
                    Else
                        IncriPrcs = IncriPrcs & "<VOUCHER>" & vbCrLf
                        IncriPrcs = IncriPrcs & "<DATE>" & TrDate & "</DATE>" & vbCrLf
                        IncriPrcs = IncriPrcs & "<PARTYNAME>" & PartyLedgerName & "</PARTYNAME>" & vbCrLf
                        IncriPrcs = IncriPrcs & "<ADDRESS>" & Address & "</ADDRESS>" & vbCrLf
                        IncriPrcs = IncriPrcs & "<NARRATION>" & narr & "</NARRATION>" & vbCrLf
                        IncriPrcs = IncriPrcs & "<VOUCHERTYPENAME>" & vchtype & "</VOUCHERTYPENAME>" & vbCrLf
                        IncriPrcs = IncriPrcs & "<VOUCHERNUMBER>" & vchrno & "</VOUCHERNUMBER>" & vbCrLf
                        IncriPrcs = IncriPrcs & "<PARTYLEDGERNAME>" & PartyLedgerName & "</PARTYLEDGERNAME>" & vbCrLf
                        IncriPrcs = IncriPrcs & "<PARTYGSTIN>" & GSTIN & "</PARTYGSTIN>" & vbCrLf
                        IncriPrcs = IncriPrcs & "<GSTREGISTRATIONTYPE>" & GSTRegistrationType & "</GSTREGISTRATIONTYPE>" & vbCrLf
                        IncriPrcs = IncriPrcs & "<STATENAME>" & StateName & "</STATENAME>" & vbCrLf
                        IncriPrcs = IncriPrcs & "<COUNTRYOFRESIDENCE>" & Country & "</COUNTRYOFRESIDENCE>" & vbCrLf
                        IncriPrcs = IncriPrcs & "<PLACEOFSUPPLY>" & State & "</PLACEOFSUPPLY>" & vbCrLf
                        IncriPrcs = IncriPrcs & "<COSTCENTRENAME>" & CostCentre & "</COSTCENTRENAME>" & vbCrLf
                        IncriPrcs = IncriPrcs & "<BASICBUYERSSALESTAXNO>" & VatTinSection & "</BASICBUYERSSALESTAXNO>" & vbCrLf
                        IncriPrcs = IncriPrcs & "<BASICBUYERNAME>" & BuyerName & "</BASICBUYERNAME>" & vbCrLf
                        IncriPrcs = IncriPrcs & "<BUYERSPANNUMBER>" & PAN & "</BUYERSPANNUMBER>" & vbCrLf
                        IncriPrcs = IncriPrcs & "<BUYERSCSTNUMBER>" & CSTNo & "</BUYERSCSTNUMBER>" & vbCrLf
                        IncriPrcs = IncriPrcs & "<REFERENCE>" & SupplierInvoice & "</REFERENCE>" & vbCrLf
                        IncriPrcs = IncriPrcs & "<BASICDATETIMEOFINVOICE>" & SupplierDate & "</BASICDATETIMEOFINVOICE>" & vbCrLf
                        IncriPrcs = IncriPrcs & "<TAXADJUSTMENT>" & IsAdvanceVch & "</TAXADJUSTMENT>" & vbCrLf
                        IncriPrcs = IncriPrcs & "<FBTPAYMENTTYPE>Default</FBTPAYMENTTYPE>" & vbCrLf
                        IncriPrcs = IncriPrcs & "<PERSISTEDVIEW>Accounting Voucher View</PERSISTEDVIEW>" & vbCrLf
                        IncriPrcs = IncriPrcs & "<EFFECTIVEDATE>" & TrDate & "</EFFECTIVEDATE>" & vbCrLf
                        IncriPrcs = IncriPrcs & "<HASCASHFLOW>Yes</HASCASHFLOW>" & vbCrLf
                        IncriPrcs = IncriPrcs & "<ISVATDUTYPAID>Yes</ISVATDUTYPAID>" & vbCrLf
                    End If

                    ' The match is case-sensitive and uses the escaped type. Any other type, such
                    ' as "payment" or "Journal", still gets the header and the closing tag but no
                    ' ledger entries.
                    Select Case vchtype
                        Case "Payment"
                            ' '''
                            ' Condition (dr cr Sign setting for Payment and Receipt)
                            ' '''
                            If CStr(Credit) = "" Or CStr(Credit) = "0" Then
                                amount = -Debit
                                IsDebit = "Yes"
                                ParLed = "No"
                                IsDeemedPositive = "No"
                            End If
                            If CStr(Debit) = "" Or CStr(Debit) = "0" Then
                                amount = Credit
                                IsDebit = "No"
                                PartyLedgerName = LedName
                                ' A credit-side Payment row also replaces BnkName, which later
                                ' Contra rows test and copy.
                                BnkName = LedName
                                ParLed = "Yes"
                                IsDeemedPositive = "No"
                            End If

                            ' A row for the bank ledger carries the cheque and transaction details
                            ' in BANKALLOCATIONS.LIST. Every other ledger gets a plain entry.
                            If LedName <> BankName Then

                                IncriPrcs = IncriPrcs & "<ALLLEDGERENTRIES.LIST>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<LEDGERNAME>" & LedName & "</LEDGERNAME>" & vbCrLf
                                ' For a ledger other than the bank, the flag follows the row's
                                ' side: Yes for a debit row and No for a credit row.
                                IncriPrcs = IncriPrcs & "<ISDEEMEDPOSITIVE>" & IsDebit & "</ISDEEMEDPOSITIVE>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<ISPARTYLEDGER>" & ParLed & "</ISPARTYLEDGER>" & vbCrLf
                                ' A Double joined with & becomes text in the current culture, so
                                ' the decimal separator written here follows the machine's
                                ' regional settings.
                                IncriPrcs = IncriPrcs & "<AMOUNT>" & amount & "</AMOUNT>" & vbCrLf

                                ' A non-empty ledger-wise narration becomes a new bill reference
                                ' named by that text. It carries the same signed amount as the
                                ' ledger entry it sits in.
                                If LedgerWiseNarr <> "" Then
                                    IncriPrcs = IncriPrcs & "<BILLALLOCATIONS.LIST>" & vbCrLf
                                    IncriPrcs = IncriPrcs & "<NAME>" & LedgerWiseNarr & "</NAME>" & vbCrLf
                                    IncriPrcs = IncriPrcs & "<BILLTYPE>New Ref</BILLTYPE>" & vbCrLf
                                    IncriPrcs = IncriPrcs & "<TDSDEDUCTEEISSPECIALRATE>No</TDSDEDUCTEEISSPECIALRATE>" & vbCrLf
                                    IncriPrcs = IncriPrcs & "<AMOUNT>" & amount & "</AMOUNT>" & vbCrLf
                                    IncriPrcs = IncriPrcs & "</BILLALLOCATIONS.LIST>" & vbCrLf
                                End If
                                IncriPrcs = IncriPrcs & "<LEDGERFROMITEM>No</LEDGERFROMITEM>" & vbCrLf
                                IncriPrcs = IncriPrcs & "</ALLLEDGERENTRIES.LIST>" & vbCrLf

                            Else
                                IncriPrcs = IncriPrcs & "<ALLLEDGERENTRIES.LIST>" & vbCrLf
                                ' This branch runs only when LedName equals BankName, so writing
                                ' BankName here gives the same ledger name the row holds.
                                IncriPrcs = IncriPrcs & "<LEDGERNAME>" & BankName & "</LEDGERNAME>" & vbCrLf
                                ' In the bank entry the flag comes from IsDeemedPositive, which
                                ' for Payment is No on either side. This differs from IsDebit,
                                ' which the other branch uses.
                                IncriPrcs = IncriPrcs & "<ISDEEMEDPOSITIVE>" & IsDeemedPositive & "</ISDEEMEDPOSITIVE>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<ISPARTYLEDGER>" & ParLed & "</ISPARTYLEDGER>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<AMOUNT>" & amount & "</AMOUNT>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<BANKALLOCATIONS.LIST>" & vbCrLf
                                ' The bank allocation carries the transaction date, the ValueDate
                                ' in YYYYMMDD form as INSTRUMENTDATE, and the cheque number in
                                ' both NAME and INSTRUMENTNUMBER.
                                IncriPrcs = IncriPrcs & "<DATE>" & TrDate & "</DATE>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<INSTRUMENTDATE>" & InstTranDate & "</INSTRUMENTDATE>" & vbCrLf
                                ' InstDFSate is a Date, so NAME and BANKERSDATE receive its
                                ' culture-dependent string form, not the YYYYMMDD form used in
                                ' INSTRUMENTDATE.
                                IncriPrcs = IncriPrcs & "<NAME>" & ChequeNo & " " & InstDFSate & "</NAME>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<TRANSACTIONTYPE>" & TransType & "</TRANSACTIONTYPE>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<PAYMENTFAVOURING>" & LedName & "</PAYMENTFAVOURING>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<INSTRUMENTNUMBER>" & ChequeNo & "</INSTRUMENTNUMBER>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<BANKERSDATE>" & InstDFSate & "</BANKERSDATE>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<PAYMENTMODE>Transacted</PAYMENTMODE>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<BANKPARTYNAME>" & LedName & "</BANKPARTYNAME>" & vbCrLf
                                ' The allocation repeats the entry's signed amount, so the two
                                ' AMOUNT values of a bank entry are always equal.
                                IncriPrcs = IncriPrcs & "<AMOUNT>" & amount & "</AMOUNT>" & vbCrLf
                                IncriPrcs = IncriPrcs & "</BANKALLOCATIONS.LIST>" & vbCrLf
                                IncriPrcs = IncriPrcs & "</ALLLEDGERENTRIES.LIST>" & vbCrLf
                            End If

                        Case "Receipt"
                            ' For Receipt, Debit 500 gives amount -500 with IsDebit Yes and
                            ' ISPARTYLEDGER Yes. Credit 500 gives amount 500 with IsDebit No and
                            ' ISPARTYLEDGER No. The party flag is therefore the reverse of
                            ' Payment's for the same side.
                            If CStr(Credit) = "" Or CStr(Credit) = "0" Then
                                amount = -Debit
                                IsDebit = "Yes"
                                ParLed = "Yes"
                                IsDeemedPositive = "Yes"
                            End If
                            If CStr(Debit) = "" Or CStr(Debit) = "0" Then
                                amount = Credit
                                IsDebit = "No"
                                PartyLedgerName = LedName
                                ' As with Payment, a credit-side Receipt row replaces BnkName, and
                                ' that value is what later Contra rows see.
                                BnkName = LedName
                                ParLed = "No"
                                IsDeemedPositive = "Yes"
                            End If

                            If LedName <> BankName Then

                                IncriPrcs = IncriPrcs & "<ALLLEDGERENTRIES.LIST>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<LEDGERNAME>" & LedName & "</LEDGERNAME>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<ISDEEMEDPOSITIVE>" & IsDebit & "</ISDEEMEDPOSITIVE>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<ISPARTYLEDGER>" & ParLed & "</ISPARTYLEDGER>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<AMOUNT>" & amount & "</AMOUNT>" & vbCrLf

                                If LedgerWiseNarr <> "" Then
                                    IncriPrcs = IncriPrcs & "<BILLALLOCATIONS.LIST>" & vbCrLf
                                    IncriPrcs = IncriPrcs & "<NAME>" & LedgerWiseNarr & "</NAME>" & vbCrLf
                                    IncriPrcs = IncriPrcs & "<BILLTYPE>New Ref</BILLTYPE>" & vbCrLf
                                    IncriPrcs = IncriPrcs & "<TDSDEDUCTEEISSPECIALRATE>No</TDSDEDUCTEEISSPECIALRATE>" & vbCrLf
                                    IncriPrcs = IncriPrcs & "<AMOUNT>" & amount & "</AMOUNT>" & vbCrLf
                                    IncriPrcs = IncriPrcs & "</BILLALLOCATIONS.LIST>" & vbCrLf
                                End If
                                IncriPrcs = IncriPrcs & "<LEDGERFROMITEM>No</LEDGERFROMITEM>" & vbCrLf
                                IncriPrcs = IncriPrcs & "</ALLLEDGERENTRIES.LIST>" & vbCrLf

                            Else

                                IncriPrcs = IncriPrcs & "<ALLLEDGERENTRIES.LIST>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<LEDGERNAME>" & BankName & "</LEDGERNAME>" & vbCrLf
                                ' For Receipt the bank entry's flag is Yes on either side.
                                IncriPrcs = IncriPrcs & "<ISDEEMEDPOSITIVE>" & IsDeemedPositive & "</ISDEEMEDPOSITIVE>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<ISPARTYLEDGER>" & ParLed & "</ISPARTYLEDGER>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<AMOUNT>" & amount & "</AMOUNT>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<BANKALLOCATIONS.LIST>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<DATE>" & TrDate & "</DATE>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<INSTRUMENTDATE>" & InstTranDate & "</INSTRUMENTDATE>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<NAME>" & ChequeNo & " " & InstDFSate & "</NAME>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<TRANSACTIONTYPE>" & TransType & "</TRANSACTIONTYPE>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<PAYMENTFAVOURING>" & LedName & "</PAYMENTFAVOURING>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<INSTRUMENTNUMBER>" & ChequeNo & "</INSTRUMENTNUMBER>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<BANKERSDATE>" & InstDFSate & "</BANKERSDATE>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<PAYMENTMODE>Transacted</PAYMENTMODE>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<BANKPARTYNAME>" & LedName & "</BANKPARTYNAME>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<AMOUNT>" & amount & "</AMOUNT>" & vbCrLf
                                IncriPrcs = IncriPrcs & "</BANKALLOCATIONS.LIST>" & vbCrLf
                                IncriPrcs = IncriPrcs & "</ALLLEDGERENTRIES.LIST>" & vbCrLf
                            End If

                        Case "Contra"
                            ' BnkName is not reset per row. After a credit-side Contra row names
                            ' its ledger here, later Contra rows keep it until another credit-side
                            ' row replaces it, but each row writes its own ledger. Before any such
                            ' row it is BankName.
                            If CStr(Debit) = "" Or CStr(Debit) = "0" Then
                                ' A Contra row with Debit 0 and Credit 1000 gets amount 1000 and
                                ' IsDebit No here. Debit 1000 with Credit 0 takes the check below
                                ' instead and gets amount -1000 and IsDebit Yes. ISPARTYLEDGER is
                                ' Yes in both cases.
                                amount = Credit
                                IsDebit = "No"
                                BnkName = LedName
                                PartyLedgerName = LedName
                                ParLed = "Yes"
                            End If

                            ' BnkNam1 copies BnkName after the debit-side check above has had its
                            ' chance to change it. It is read only in the Else branch further
                            ' down.
                            Dim BnkNam1 As String = BnkName

                            If CStr(Credit) = "" Or CStr(Credit) = "0" Then
                                amount = -Debit
                                IsDebit = "Yes"
                                ParLed = "Yes"
                            End If

                            ' A non-empty BnkName writes the row's ledger with ISLASTDEEMEDPOSITIVE No.
                            ' With BnkName empty, the row's own ledger is written with Yes.
                            If BnkName <> "" Then

                                ' Unlike the Payment and Receipt bank entries, every Contra entry
                                ' carries a BANKALLOCATIONS.LIST for whatever ledger the row
                                ' names. It leaves out INSTRUMENTDATE, INSTRUMENTNUMBER,
                                ' PAYMENTFAVOURING and BANKERSDATE.
                                IncriPrcs = IncriPrcs & "<ALLLEDGERENTRIES.LIST>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<LEDGERNAME>" & LedName & "</LEDGERNAME>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<ISDEEMEDPOSITIVE>" & IsDebit & "</ISDEEMEDPOSITIVE>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<ISPARTYLEDGER>" & ParLed & "</ISPARTYLEDGER>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<AMOUNT>" & amount & "</AMOUNT>" & vbCrLf
                                ' ISLASTDEEMEDPOSITIVE is written only in Contra entries; Payment
                                ' and Receipt entries never include it.
                                IncriPrcs = IncriPrcs & "<ISLASTDEEMEDPOSITIVE>No</ISLASTDEEMEDPOSITIVE>" & vbCrLf

                                IncriPrcs = IncriPrcs & "<BANKALLOCATIONS.LIST>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<DATE>" & TrDate & "</DATE>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<NAME>" & ChequeNo & " " & InstDFSate & "</NAME>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<TRANSACTIONTYPE>" & TransType & "</TRANSACTIONTYPE>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<PAYMENTMODE>Transacted</PAYMENTMODE>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<AMOUNT>" & amount & "</AMOUNT>" & vbCrLf
                                IncriPrcs = IncriPrcs & "</BANKALLOCATIONS.LIST>" & vbCrLf

                                IncriPrcs = IncriPrcs & "</ALLLEDGERENTRIES.LIST>" & vbCrLf

                            Else
                                ' This branch runs only while BnkName still holds an empty
                                ' BankName. Every credit-side assignment copies LedName, which the
                                ' row check requires to be non-empty.
                                IncriPrcs = IncriPrcs & "<ALLLEDGERENTRIES.LIST>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<LEDGERNAME>" & LedName & "</LEDGERNAME>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<ISDEEMEDPOSITIVE>" & IsDebit & "</ISDEEMEDPOSITIVE>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<ISPARTYLEDGER>" & ParLed & "</ISPARTYLEDGER>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<AMOUNT>" & amount & "</AMOUNT>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<ISLASTDEEMEDPOSITIVE>Yes</ISLASTDEEMEDPOSITIVE>" & vbCrLf

                                IncriPrcs = IncriPrcs & "<BANKALLOCATIONS.LIST>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<DATE>" & TrDate & "</DATE>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<NAME>" & ChequeNo & " " & InstDFSate & "</NAME>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<TRANSACTIONTYPE>" & TransType & "</TRANSACTIONTYPE>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<PAYMENTMODE>Transacted</PAYMENTMODE>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<BANKNAME>" & BnkNam1 & "</BANKNAME>" & vbCrLf
                                IncriPrcs = IncriPrcs & "<AMOUNT>" & amount & "</AMOUNT>" & vbCrLf
                                IncriPrcs = IncriPrcs & "</BANKALLOCATIONS.LIST>" & vbCrLf
                                IncriPrcs = IncriPrcs & "</ALLLEDGERENTRIES.LIST>" & vbCrLf
                            End If
                    End Select

                    ' Set only for rows that pass the check above, so a skipped row does not
                    ' change which voucher is open.
                    PrevVchNo = vchrno

                    ' The voucher is closed only when the next grid row has a different VchNumber,
                    ' so rows of one voucher must sit next to each other in the grid. On the last
                    ' row the lookahead read throws, PrevCertNo_SecondRow stays empty, and the
                    ' voucher is closed unless its own number is empty.
                    If Not PrevVchNo = PrevCertNo_SecondRow Then
                        ' With VchNumbers 7, 7, 8, the first row sees 7 ahead and stays open. The
                        ' second row sees 8 and closes voucher 7. The last row's lookahead is
                        ' empty, so it closes voucher 8.
                        IncriPrcs = IncriPrcs & " </VOUCHER>" & vbCrLf
                    End If

                End If

            Next

            ' Empty means no row passed the check, so the user is told and no file is written.
            If IncriPrcs = "" Then
                ' This exit leaves Excel's DisplayAlerts and ScreenUpdating as they are, unlike
                ' the normal end of the method.
                GlobalVariable1.EndPrb()
                MessageBox.Show("Cells cannot be empty.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' The collected vouchers go after the opening TALLYMESSAGE tag and before the closing
            ' tags that follow, which completes the envelope.
            AllRows = AllRows & IncriPrcs

            AllRows = AllRows & "</TALLYMESSAGE>" & vbCrLf
            AllRows = AllRows & "</DATA>" & vbCrLf
            AllRows = AllRows & "</BODY>" & vbCrLf
            AllRows = AllRows & "</ENVELOPE>"
            If rb_NewWorkbook.Checked = True Then
                ' An existing file is never overwritten; the user is told and the method stops.
                ' Nothing is written while rb_NewWorkbook is unchecked.
                If IO.File.Exists(xmlpath) = False Then
                    ' File.WriteAllText without an encoding writes UTF-8 with no byte order mark.
                    ' The envelope itself carries no XML declaration.
                    IO.File.WriteAllText(xmlpath, AllRows)
                    GlobalVariable1.EndPrb()
                    MessageBox.Show("Bank Statements are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    GlobalVariable1.EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Like the empty case, this exit skips the Excel settings reset at the end of
                    ' the method.
                    Exit Sub
                End If
            End If
            ' Reached after a successful write or when rb_NewWorkbook is unchecked. In the second
            ' case the built XML is discarded and no message is shown.
            GlobalVariable1.EndPrb()
            ' This method never turns these settings off itself; it only turns them back on for
            ' the add-in's Excel application.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Catch ex As Exception
            ' Turns Excel alerts and screen updating back on when anything above throws.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            GlobalVariable1.EndPrb()
            ' The exception's own message is shown, and the partly built XML in AllRows and
            ' IncriPrcs is discarded.
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Escapes the three characters that matter in element text. Ampersands are replaced first, so
    ''' the entities added for &lt; and &gt; are not escaped a second time. For example, A&lt;B
    ''' &amp; C becomes A&amp;lt;B &amp;amp; C. Quotes are left as they are.
    ''' </summary>
    Private Shared Function EscapeXmlText(ByVal s As String) As String
        ' GSTRegistrationType is assigned without ToString, so a cell holding Nothing makes it
        ' Nothing. Returning it unchanged avoids calling Replace on Nothing, and string
        ' concatenation later writes it as empty.
        If s Is Nothing Then Return s
        Return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
    End Function

End Class
