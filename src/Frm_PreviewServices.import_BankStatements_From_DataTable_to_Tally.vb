' Turns the rows of the preview grid into one voucher-import XML envelope and can save it to disk.
' The method first builds a fixed header in xmlstr. It then adds voucher and ledger-entry blocks
' to xmllist one row at a time, and finally wraps xmllist in the closing tags. Consecutive kept
' rows that share a VchNumber are grouped under one VOUCHER element. Each kept row adds one
' ALLLEDGERENTRIES.LIST, whose shape depends on the voucher type and on whether the row's ledger
' is BankName. The method depends on form members seen here only through use: dgv_PreviewData,
' BankName, xmlpath, rb_NewWB, and GlobalVariable1.EndPrb, which each exit path calls.
Imports System.Data.OleDb
Imports System.Management
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.IO
Imports System.Math
Imports System.Security.Cryptography
Imports Newtonsoft.Json

Partial Public Class Frm_PreviewServices
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Walks every row of dgv_PreviewData in grid order and builds one voucher import envelope as a
    ''' string. The envelope is written to xmlpath only when rb_NewWB is checked and no file already
    ''' exists there. Any exception is reported after Excel alerts and screen updating are turned
    ''' back on.
    ''' </summary>
    Protected Sub import_BankStatements_From_DataTable_to_Tally()
        Try
            Dim vchnumber As String = Nothing
            ' qty holds the row's Debit value and rate holds its Credit value. Both are reset to 0
            ' at the start of each row, so an unreadable cell counts as no amount on that side.
            Dim qty As Double = 1
            Dim Narration As String
            Dim ledgerwisenarration As String
            Dim rate As Double = 1
            ' Starts at 1. It is assigned only
            ' inside the voucher-type branches and is never reset per row.
            Dim Tmp_amnt As Double = 1
            Dim Tmp_batch As Integer = Nothing
            Dim listcrname_org As String = Nothing
            Dim I1 As String = Nothing
            Dim igstledger As Integer = 1
            Dim pos As Double
            Dim InstrumentDate As Date = Nothing
            Dim trdate As Date = Nothing
            Dim vdate As Date = Nothing
            ' taxadjustment is Nothing or "Advance Receipt". Concatenating Nothing into a string
            ' yields an empty TAXADJUSTMENT element.
            Dim taxadjustment As String = Nothing
            Dim supdate As Date = Nothing
            ' xmllist collects only the voucher blocks and is kept apart from the fixed header in
            ' xmlstr. That lets the test after the loop tell whether any row qualified at all.
            Dim xmllist As String = ""
            ' The HEADER and DESC sections are constant text. Only the DATA section changes with
            ' the grid contents.
            Dim xmlstr As String = "<ENVELOPE>" & vbNewLine
            xmlstr &= "<HEADER>" & vbNewLine
            xmlstr &= "<VERSION>1</VERSION>" & vbNewLine
            xmlstr &= "<TALLYREQUEST>Import</TALLYREQUEST>" & vbNewLine
            xmlstr &= "<TYPE>Data</TYPE>" & vbNewLine
            xmlstr &= "<ID>Vouchers</ID>" & vbNewLine
            xmlstr &= "</HEADER>" & vbNewLine
            xmlstr &= "<BODY>" & vbNewLine
            xmlstr &= "<DESC>" & vbNewLine
            xmlstr &= "<STATICVARIABLES>" & vbNewLine
            xmlstr &= "<IMPORTDUPS>@@DUPIGNORECOMBINE</IMPORTDUPS>" & vbNewLine
            xmlstr &= "</STATICVARIABLES>" & vbNewLine
            xmlstr &= "</DESC>" & vbNewLine
            xmlstr &= "<DATA>" & vbNewLine
            xmlstr &= "<TALLYMESSAGE>" & vbNewLine
            ' These three variables decide where VOUCHER elements open and close. vchnumprev is
            ' the number of the last row that produced output, vchnumnext is the number in the
            ' next grid row, and vchopen records that a VOUCHER has been opened and not yet
            ' closed.
            Dim vchnumprev As String = Nothing
            Dim vchnumnext As String = Nothing
            Dim vchopen As Boolean = False
            Dim ledname As String
            Dim vchtype As String
            Dim ispartyledger As String
            Dim bankref As String
            Dim chequeno As String
            Dim billref As String
            Dim trasactiontype As String
            Dim amount As String
            Dim Advance As String
            Dim PartyLedgerName As String
            Dim Lst_No As String
            Dim Cst_No As String
            Dim costationame As String
            Dim Buyername As String
            Dim RegTypeName As String
            Dim gstrno As String
            Dim pan As String
            Dim Address_1 As String
            Dim statename As String
            Dim countryname As String
            Dim plcofsup As String
            Dim supplierinvno As String
            Dim invdate As String
            Dim valuedate As String
            Dim supinvdate As String
            ' crname starts as BankName. A Payment, Receipt or Contra row that has only a Credit
            ' value overwrites it with that row's ledger. It is not reset per row, so a later
            ' Contra row sees whichever ledger last set it.
            Dim crname As String = BankName

            ' Per-row fields are cleared first, so a cell that fails to read leaves "" or 0 rather
            ' than the previous row's value. Tmp_amnt, listcrname_org, I1, crname and
            ' taxadjustment are not cleared and keep earlier values.
            For i = 0 To dgv_PreviewData.Rows.Count - 1
                Narration = ""
                ledgerwisenarration = ""
                ledname = ""
                vchtype = ""
                vchnumber = ""
                vchnumnext = ""
                qty = 0
                rate = 0
                ispartyledger = ""
                bankref = ""
                chequeno = ""
                billref = ""
                trasactiontype = ""
                amount = ""
                Advance = ""
                PartyLedgerName = ""
                Lst_No = ""
                Cst_No = ""
                costationame = ""
                Buyername = ""
                RegTypeName = ""
                gstrno = ""
                pan = ""
                Address_1 = ""
                statename = ""
                countryname = ""
                plcofsup = ""
                supplierinvno = ""
                invdate = ""
                valuedate = ""
                supinvdate = ""
                trdate = Nothing
                vdate = Nothing
                ' Each cell read has its own Try, so a missing column or a Nothing value only
                ' leaves that one field at its cleared value. If TrDate cannot be parsed, amount
                ' stays "" and the row is skipped.
                Try
                    ' CDate parses the cell text using the current culture's date rules. A failure
                    ' here leaves trdate as Nothing, which the next block treats as no date.
                    trdate = CDate(dgv_PreviewData.Rows(i).Cells("TrDate").Value.ToString())
                Catch ex As Exception

                End Try
                Try
                    If trdate = Nothing Then Exit Try
                    ' The date parts are joined as yyyymmdd. For example, month 3 becomes "03" and
                    ' day 15 stays "15", so the result is the four-digit year followed by "0315".
                    ' This string is later used for DATE, EFFECTIVEDATE and the bank allocation
                    ' DATE.
                    Dim yr As String = trdate.Year.ToString
                    Dim mnth As String = trdate.Month.ToString
                    Dim dy As String = trdate.Day.ToString
                    If Len(mnth) = 1 Then
                        amount = yr & "0" & mnth
                    Else
                        amount = yr & mnth
                    End If
                    If Len(dy) = 1 Then
                        amount = amount & "0" & dy
                    Else
                        amount = amount & dy
                    End If
                Catch ex As Exception

                End Try
                Try
                    ledname = dgv_PreviewData.Rows(i).Cells("Led_Name").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    vchtype = dgv_PreviewData.Rows(i).Cells("VchType").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    vchnumber = dgv_PreviewData.Rows(i).Cells("VchNumber").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    ' This reads the following grid row, not the current one. On the last row,
                    ' index i + 1 is past the end, so the read throws and vchnumnext stays "". The
                    ' closing test at the end of the row then treats the voucher as finished.
                    vchnumnext = dgv_PreviewData.Rows(i + 1).Cells("VchNumber").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    ' A blank or non-numeric Debit cell makes CDbl throw, leaving qty at 0. Zero
                    ' counts as no debit both in the keep test and in the per-type amount tests
                    ' below.
                    qty = CDbl(dgv_PreviewData.Rows(i).Cells("Debit").Value.ToString())
                Catch ex As Exception

                End Try
                Try
                    rate = CDbl(dgv_PreviewData.Rows(i).Cells("Credit").Value.ToString())
                Catch ex As Exception

                End Try
                Try
                    trasactiontype = dgv_PreviewData.Rows(i).Cells("TransType").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    Narration = dgv_PreviewData.Rows(i).Cells("Narration").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    ledgerwisenarration = dgv_PreviewData.Rows(i).Cells("LedgerWiseNarration").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    ' The parsed Date is kept in vdate as well as formatted into valuedate. vdate
                    ' is used directly in the bank allocation NAME, and valuedate is used in
                    ' BANKERSDATE.
                    vdate = CDate(dgv_PreviewData.Rows(i).Cells("ValueDate").Value.ToString)
                    ' CDate(Nothing) is the minimum date, so an unset date is skipped and
                    ' valuedate stays "". If the cell fails to parse, valuedate stays "" and vdate
                    ' stays the minimum date.
                    If vdate <> CDate(Nothing) Then
                        Dim yr As String = vdate.Year.ToString
                        Dim mnth As String = vdate.Month.ToString
                        Dim dy As String = vdate.Day.ToString
                        If Len(mnth) = 1 Then
                            valuedate = yr & "0" & mnth
                        Else
                            valuedate = yr & mnth
                        End If
                        If Len(dy) = 1 Then
                            valuedate = valuedate & "0" & dy
                        Else
                            valuedate = valuedate & dy
                        End If
                    End If
                Catch ex As Exception

                End Try
                Try
                    ' InstrumentDate is not cleared at the top of the row, so a failed read leaves
                    ' the previous row's Date in it. Only supinvdate reaches the XML, and
                    ' supinvdate is cleared per row, so a failed read gives an empty
                    ' INSTRUMENTDATE.
                    InstrumentDate = CDate(dgv_PreviewData.Rows(i).Cells("InstrumentDate").Value.ToString)
                    If InstrumentDate <> CDate(Nothing) Then
                        Dim yr As String = InstrumentDate.Year.ToString
                        Dim mnth As String = InstrumentDate.Month.ToString
                        Dim dy As String = InstrumentDate.Day.ToString
                        If Len(mnth) = 1 Then
                            supinvdate = yr & "0" & mnth
                        Else
                            supinvdate = yr & mnth
                        End If
                        If Len(dy) = 1 Then
                            supinvdate = supinvdate & "0" & dy
                        Else
                            supinvdate = supinvdate & dy
                        End If
                    End If
                Catch ex As Exception

                End Try
                Try
                    chequeno = dgv_PreviewData.Rows(i).Cells("ChequeNo").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    PartyLedgerName = dgv_PreviewData.Rows(i).Cells("PartyLedgerName").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    Address_1 = dgv_PreviewData.Rows(i).Cells("Address").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    statename = dgv_PreviewData.Rows(i).Cells("StateName").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    countryname = dgv_PreviewData.Rows(i).Cells("Country").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    gstrno = dgv_PreviewData.Rows(i).Cells("GSTIN").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    pan = dgv_PreviewData.Rows(i).Cells("PAN").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    plcofsup = dgv_PreviewData.Rows(i).Cells("PlaceOfSupply").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    Cst_No = dgv_PreviewData.Rows(i).Cells("CSTNo").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    Lst_No = dgv_PreviewData.Rows(i).Cells("VATTinNo").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    costationame = dgv_PreviewData.Rows(i).Cells("Cost Centre").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    ' This follows the same pattern as ValueDate. The yyyymmdd text goes into
                    ' invdate, which fills BASICDATETIMEOFINVOICE in the voucher header.
                    supdate = CDate(dgv_PreviewData.Rows(i).Cells("SupplierDate").Value.ToString)
                    If supdate <> CDate(Nothing) Then
                        Dim yr As String = supdate.Year.ToString
                        Dim mnth As String = supdate.Month.ToString
                        Dim dy As String = supdate.Day.ToString
                        If Len(mnth) = 1 Then
                            invdate = yr & "0" & mnth
                        Else
                            invdate = yr & mnth
                        End If
                        If Len(dy) = 1 Then
                            invdate = invdate & "0" & dy
                        Else
                            invdate = invdate & dy
                        End If
                    End If
                Catch ex As Exception

                End Try
                Try
                    supplierinvno = dgv_PreviewData.Rows(i).Cells("SupplierInvoice").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    ' IsAdvanceReceipt is later compared with "Yes" ignoring case. Any other text,
                    ' or a missing cell, counts as not an advance.
                    Advance = dgv_PreviewData.Rows(i).Cells("IsAdvanceReceipt").Value.ToString
                Catch ex As Exception

                End Try
                Try
                    ' Value is converted to String implicitly, without ToString. A value that
                    ' cannot be converted throws into this handler and leaves RegTypeName as "".
                    RegTypeName = dgv_PreviewData.Rows(i).Cells("GSTRegisterationType").Value
                Catch ex As Exception

                End Try
                Try
                    Buyername = dgv_PreviewData.Rows(i).Cells("BuyerName").Value.ToString
                Catch ex As Exception

                End Try

                ' Ampersands must be replaced before quotes. Otherwise the & introduced by &quot;
                ' would itself become &amp;quot;. Only the fields below are escaped.
                Narration = Narration.Replace("&", "&amp;")
                ledname = ledname.Replace("&", "&amp;")
                vchtype = vchtype.Replace("&", "&amp;")
                trasactiontype = trasactiontype.Replace("&", "&amp;")
                Narration = Narration.Replace("""", "&quot;")
                ledname = ledname.Replace("""", "&quot;")
                vchtype = vchtype.Replace("""", "&quot;")
                trasactiontype = trasactiontype.Replace("""", "&quot;")
                ' Angle brackets are replaced only in Narration and ledname. vchtype and
                ' trasactiontype get the ampersand and quote replacements above but keep any < or
                ' > characters.
                Narration = Narration.Replace("<", "&lt;").Replace(">", "&gt;")
                ledname = ledname.Replace("<", "&lt;").Replace(">", "&gt;")
                ' These chained calls keep the same ampersand-first order. chequeno has no quote
                ' replacement.
                PartyLedgerName = PartyLedgerName.Replace("&", "&amp;").Replace("""", "&quot;").Replace("<", "&lt;").Replace(">", "&gt;")
                chequeno = chequeno.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
                Address_1 = Address_1.Replace("&", "&amp;").Replace("""", "&quot;").Replace("<", "&lt;").Replace(">", "&gt;")
                ' taxadjustment is reassigned on every row. The TAXADJUSTMENT written in a voucher
                ' header therefore reflects the row that opened that voucher.
                If LCase(Advance) = LCase("Yes") Then
                    taxadjustment = "Advance Receipt"
                Else
                    taxadjustment = Nothing
                End If
                ' A row is kept only when its own Debit or Credit is non-zero.
                If vchtype <> "" And ledname <> "" And amount <> "" And (qty <> 0 Or rate <> 0) Then


                    If pos = 2 Then
                        xmllist &= "<VOUCHER>" & vbNewLine
                        xmllist &= "<DATE>" & amount & "</DATE>" & vbNewLine
                        xmllist &= "<PARTYNAME>" & PartyLedgerName & "</PARTYNAME>" & vbNewLine
                        xmllist &= "<ADDRESS>" & Address_1 & "</ADDRESS>" & vbNewLine
                        xmllist &= "<NARRATION>" & Narration & "</NARRATION>" & vbNewLine
                        xmllist &= "<VOUCHERTYPENAME>" & vchtype & "</VOUCHERTYPENAME>" & vbNewLine
                        xmllist &= "<VOUCHERNUMBER>" & vchnumber & "</VOUCHERNUMBER>" & vbNewLine
                        xmllist &= "<PARTYLEDGERNAME>" & PartyLedgerName & "</PARTYLEDGERNAME>" & vbNewLine
                        xmllist &= "<PARTYGSTIN>" & gstrno & "</PARTYGSTIN>" & vbNewLine
                        xmllist &= "<GSTREGISTRATIONTYPE>" & RegTypeName & "</GSTREGISTRATIONTYPE>" & vbNewLine
                        xmllist &= "<STATENAME>" & statename & "</STATENAME>" & vbNewLine
                        xmllist &= "<COUNTRYOFRESIDENCE>" & countryname & "</COUNTRYOFRESIDENCE>" & vbNewLine
                        xmllist &= "<PLACEOFSUPPLY>" & plcofsup & "</PLACEOFSUPPLY>" & vbNewLine
                        xmllist &= "<COSTCENTRENAME>" & costationame & "</COSTCENTRENAME>" & vbNewLine
                        xmllist &= "<BASICBUYERSSALESTAXNO>" & Lst_No & "</BASICBUYERSSALESTAXNO>" & vbNewLine
                        xmllist &= "<BASICBUYERNAME>" & Buyername & "</BASICBUYERNAME>" & vbNewLine
                        xmllist &= "<BUYERSPANNUMBER>" & pan & "</BUYERSPANNUMBER>" & vbNewLine
                        xmllist &= "<BUYERSCSTNUMBER>" & Cst_No & "</BUYERSCSTNUMBER>" & vbNewLine
                        xmllist &= "<REFERENCE>" & supplierinvno & "</REFERENCE>" & vbNewLine
                        xmllist &= "<BASICDATETIMEOFINVOICE>" & invdate & "</BASICDATETIMEOFINVOICE>" & vbNewLine
                        xmllist &= "<TAXADJUSTMENT>" & taxadjustment & "</TAXADJUSTMENT>" & vbNewLine
                        xmllist &= "<FBTPAYMENTTYPE>" & "Default" & "</FBTPAYMENTTYPE>" & vbNewLine
                        xmllist &= "<PERSISTEDVIEW>" & "Accounting Voucher View" & "</PERSISTEDVIEW>" & vbNewLine
                        xmllist &= "<EFFECTIVEDATE>" & amount & "</EFFECTIVEDATE>" & vbNewLine
                        xmllist &= "<HASCASHFLOW>" & "Yes" & "</HASCASHFLOW>" & vbNewLine
                        xmllist &= "<ISVATDUTYPAID>" & "Yes" & "</ISVATDUTYPAID>" & vbNewLine

                    Else
                        ' A header is written when the number differs from the last emitted row
                        ' or no voucher is open. The header fields therefore come from the first
                        ' row of each voucher group.
                        If vchnumprev <> vchnumber Or Not vchopen Then
                            ' A voucher that is still open is closed here before a voucher with a
                            ' new number starts. For example, take numbers 7, 7, 8 where the
                            ' second 7 has zero Debit and Credit. Row one sees next number 7 and
                            ' stays open. Row two is skipped. Row three differs from vchnumprev 7,
                            ' so voucher 7 is closed here before voucher 8 opens.
                            If vchopen Then
                                xmllist &= " </VOUCHER>" & vbNewLine
                            End If
                            ' vchopen is set as the header starts. The closing test at the end of
                            ' this row, or the check after the loop, will then emit the matching
                            ' closing tag.
                            vchopen = True
                            xmllist &= "<VOUCHER>" & vbNewLine
                            ' DATE and EFFECTIVEDATE both take amount, which holds the row's
                            ' TrDate as yyyymmdd text, not a money value.
                            xmllist &= "<DATE>" & amount & "</DATE>" & vbNewLine
                            xmllist &= "<PARTYNAME>" & PartyLedgerName & "</PARTYNAME>" & vbNewLine
                            xmllist &= "<ADDRESS>" & Address_1 & "</ADDRESS>" & vbNewLine
                            xmllist &= "<NARRATION>" & Narration & "</NARRATION>" & vbNewLine
                            xmllist &= "<VOUCHERTYPENAME>" & vchtype & "</VOUCHERTYPENAME>" & vbNewLine
                            xmllist &= "<VOUCHERNUMBER>" & vchnumber & "</VOUCHERNUMBER>" & vbNewLine
                            xmllist &= "<PARTYLEDGERNAME>" & PartyLedgerName & "</PARTYLEDGERNAME>" & vbNewLine
                            xmllist &= "<PARTYGSTIN>" & gstrno & "</PARTYGSTIN>" & vbNewLine
                            xmllist &= "<GSTREGISTRATIONTYPE>" & RegTypeName & "</GSTREGISTRATIONTYPE>" & vbNewLine
                            xmllist &= "<STATENAME>" & statename & "</STATENAME>" & vbNewLine
                            xmllist &= "<COUNTRYOFRESIDENCE>" & countryname & "</COUNTRYOFRESIDENCE>" & vbNewLine
                            xmllist &= "<PLACEOFSUPPLY>" & plcofsup & "</PLACEOFSUPPLY>" & vbNewLine
                            xmllist &= "<COSTCENTRENAME>" & costationame & "</COSTCENTRENAME>" & vbNewLine
                            xmllist &= "<BASICBUYERSSALESTAXNO>" & Lst_No & "</BASICBUYERSSALESTAXNO>" & vbNewLine
                            xmllist &= "<BASICBUYERNAME>" & Buyername & "</BASICBUYERNAME>" & vbNewLine
                            xmllist &= "<BUYERSPANNUMBER>" & pan & "</BUYERSPANNUMBER>" & vbNewLine
                            xmllist &= "<BUYERSCSTNUMBER>" & Cst_No & "</BUYERSCSTNUMBER>" & vbNewLine
                            xmllist &= "<REFERENCE>" & supplierinvno & "</REFERENCE>" & vbNewLine
                            xmllist &= "<BASICDATETIMEOFINVOICE>" & invdate & "</BASICDATETIMEOFINVOICE>" & vbNewLine
                            xmllist &= "<TAXADJUSTMENT>" & taxadjustment & "</TAXADJUSTMENT>" & vbNewLine
                            xmllist &= "<FBTPAYMENTTYPE>" & "Default" & "</FBTPAYMENTTYPE>" & vbNewLine
                            xmllist &= "<PERSISTEDVIEW>" & "Accounting Voucher View" & "</PERSISTEDVIEW>" & vbNewLine
                            xmllist &= "<EFFECTIVEDATE>" & amount & "</EFFECTIVEDATE>" & vbNewLine
                            xmllist &= "<HASCASHFLOW>" & "Yes" & "</HASCASHFLOW>" & vbNewLine
                            xmllist &= "<ISVATDUTYPAID>" & "Yes" & "</ISVATDUTYPAID>" & vbNewLine
                        End If
                    End If
                    ' Only one of Debit and Credit may be filled. Debit 500 with Credit 0 gives
                    ' Tmp_amnt -500 and deemed-positive "Yes". Credit 500 with Debit 0 gives 500
                    ' and "No". When both are non-zero, neither block runs and the previous row's
                    ' amount and flags are reused.
                    If vchtype = "Payment" Then
                        ' For a Double, CStr gives "0" only when the value is zero, so this test
                        ' amounts to Credit being zero. The row is then treated as a debit, and
                        ' its amount is written negated.
                        If CStr(rate) = "" Or CStr(rate) = "0" Then
                            Tmp_amnt = -qty
                            listcrname_org = "Yes"
                            ispartyledger = "No"
                            I1 = "No"
                        End If
                        If CStr(qty) = "" Or CStr(qty) = "0" Then
                            Tmp_amnt = rate
                            listcrname_org = "No"
                            PartyLedgerName = ledname
                            ' crname is not written anywhere in Payment output. It carries over to
                            ' later rows, where only a Contra row reads it.
                            crname = ledname
                            ispartyledger = "Yes"
                            I1 = "No"
                        End If
                        ' A row whose ledger is not the bank gets a plain ledger entry. A row for
                        ' the bank ledger gets a ledger entry with a BANKALLOCATIONS.LIST. For
                        ' example, a Payment bank row with Credit 500 writes AMOUNT 500,
                        ' ISDEEMEDPOSITIVE "No" from I1, and ISPARTYLEDGER "Yes".
                        If ledname <> BankName Then
                            xmllist &= "<ALLLEDGERENTRIES.LIST>" & vbNewLine
                            xmllist &= "<LEDGERNAME>" & ledname & "</LEDGERNAME>" & vbNewLine
                            xmllist &= "<ISDEEMEDPOSITIVE>" & listcrname_org & "</ISDEEMEDPOSITIVE>" & vbNewLine
                            xmllist &= "<ISPARTYLEDGER>" & ispartyledger & "</ISPARTYLEDGER>" & vbNewLine
                            xmllist &= "<AMOUNT>" & Tmp_amnt & "</AMOUNT>" & vbNewLine
                            If billref <> "" Then
                                xmllist &= "<BILLALLOCATIONS.LIST>" & vbNewLine
                                xmllist &= "<NAME>" & billref & "</NAME>" & vbNewLine
                                xmllist &= "<BILLTYPE>" & "New Ref" & "</BILLTYPE>" & vbNewLine
                                xmllist &= "<TDSDEDUCTEEISSPECIALRATE>" & "No" & "</TDSDEDUCTEEISSPECIALRATE>" & vbNewLine
                                xmllist &= "<AMOUNT>" & Tmp_amnt & "</AMOUNT>" & vbNewLine
                                xmllist &= "</BILLALLOCATIONS.LIST>" & vbNewLine
                            End If
                            xmllist &= "<LEDGERFROMITEM>" & "No" & "</LEDGERFROMITEM>" & vbNewLine
                            xmllist &= "</ALLLEDGERENTRIES.LIST>" & vbNewLine
                        Else
                            xmllist &= "<ALLLEDGERENTRIES.LIST>" & vbNewLine
                            xmllist &= "<LEDGERNAME>" & BankName & "</LEDGERNAME>" & vbNewLine
                            ' The bank entry takes its deemed-positive flag from I1 rather than
                            ' listcrname_org. For Payment, I1 is "No" on both the debit and the
                            ' credit side.
                            xmllist &= "<ISDEEMEDPOSITIVE>" & I1 & "</ISDEEMEDPOSITIVE>" & vbNewLine
                            xmllist &= "<ISPARTYLEDGER>" & ispartyledger & "</ISPARTYLEDGER>" & vbNewLine
                            xmllist &= "<AMOUNT>" & Tmp_amnt & "</AMOUNT>" & vbNewLine
                            xmllist &= "<BANKALLOCATIONS.LIST>" & vbNewLine
                            xmllist &= "<DATE>" & amount & "</DATE>" & vbNewLine
                            xmllist &= "<INSTRUMENTDATE>" & supinvdate & "</INSTRUMENTDATE>" & vbNewLine
                            ' NAME joins the cheque number and the Date vdate with a space. It
                            ' uses vdate rather than the yyyymmdd valuedate, so the text follows
                            ' VB's default Date-to-String conversion. When ValueDate is missing,
                            ' vdate is still the default Date from the reset at the top of the
                            ' row.
                            xmllist &= "<NAME>" & chequeno & " " & vdate & "</NAME>" & vbNewLine
                            xmllist &= "<TRANSACTIONTYPE>" & trasactiontype & "</TRANSACTIONTYPE>" & vbNewLine
                            xmllist &= "<PAYMENTFAVOURING>" & ledname & "</PAYMENTFAVOURING>" & vbNewLine
                            xmllist &= "<INSTRUMENTNUMBER>" & chequeno & "</INSTRUMENTNUMBER>" & vbNewLine
                            ' BANKERSDATE is empty when ValueDate is missing or unparseable,
                            ' because valuedate is cleared per row.
                            xmllist &= "<BANKERSDATE>" & valuedate & "</BANKERSDATE>" & vbNewLine
                            xmllist &= "<PAYMENTMODE>Transacted</PAYMENTMODE>" & vbNewLine
                            xmllist &= "<BANKPARTYNAME>" & ledname & "</BANKPARTYNAME>" & vbNewLine
                            xmllist &= "<AMOUNT>" & Tmp_amnt & "</AMOUNT>" & vbNewLine
                            xmllist &= "</BANKALLOCATIONS.LIST>" & vbNewLine
                            xmllist &= "</ALLLEDGERENTRIES.LIST>" & vbNewLine
                        End If

                    ElseIf vchtype = "Receipt" Then

                        ' Receipt uses the same two tests as Payment with different flags. For
                        ' example, a non-bank Receipt row with Credit 1000 writes AMOUNT 1000,
                        ' ISDEEMEDPOSITIVE "No" and ISPARTYLEDGER "No". With Debit 1000 instead,
                        ' it writes AMOUNT -1000 with both flags "Yes".
                        If CStr(rate) = "" Or CStr(rate) = "0" Then
                            Tmp_amnt = -qty
                            listcrname_org = "Yes"
                            ispartyledger = "Yes"
                            I1 = "Yes"
                        End If
                        If CStr(qty) = "" Or CStr(qty) = "0" Then
                            Tmp_amnt = rate
                            listcrname_org = "No"
                            PartyLedgerName = ledname
                            crname = ledname
                            ispartyledger = "No"
                            I1 = "Yes"
                        End If
                        ' The element layout matches the Payment branch exactly. Only the flag
                        ' values set above differ, and for Receipt I1 is "Yes" on both sides.
                        If ledname <> BankName Then
                            xmllist &= "<ALLLEDGERENTRIES.LIST>" & vbNewLine
                            xmllist &= "<LEDGERNAME>" & ledname & "</LEDGERNAME>" & vbNewLine
                            xmllist &= "<ISDEEMEDPOSITIVE>" & listcrname_org & "</ISDEEMEDPOSITIVE>" & vbNewLine
                            xmllist &= "<ISPARTYLEDGER>" & ispartyledger & "</ISPARTYLEDGER>" & vbNewLine
                            xmllist &= "<AMOUNT>" & Tmp_amnt & "</AMOUNT>" & vbNewLine
                            If billref <> "" Then
                                xmllist &= "<BILLALLOCATIONS.LIST>" & vbNewLine
                                xmllist &= "<NAME>" & billref & "</NAME>" & vbNewLine
                                xmllist &= "<BILLTYPE>" & "New Ref" & "</BILLTYPE>" & vbNewLine
                                xmllist &= "<TDSDEDUCTEEISSPECIALRATE>" & "No" & "</TDSDEDUCTEEISSPECIALRATE>" & vbNewLine
                                xmllist &= "<AMOUNT>" & Tmp_amnt & "</AMOUNT>" & vbNewLine
                                xmllist &= "</BILLALLOCATIONS.LIST>" & vbNewLine
                            End If
                            xmllist &= "<LEDGERFROMITEM>" & "No" & "</LEDGERFROMITEM>" & vbNewLine
                            xmllist &= "</ALLLEDGERENTRIES.LIST>" & vbNewLine
                        Else
                            xmllist &= "<ALLLEDGERENTRIES.LIST>" & vbNewLine
                            xmllist &= "<LEDGERNAME>" & BankName & "</LEDGERNAME>" & vbNewLine
                            xmllist &= "<ISDEEMEDPOSITIVE>" & I1 & "</ISDEEMEDPOSITIVE>" & vbNewLine
                            xmllist &= "<ISPARTYLEDGER>" & ispartyledger & "</ISPARTYLEDGER>" & vbNewLine
                            xmllist &= "<AMOUNT>" & Tmp_amnt & "</AMOUNT>" & vbNewLine
                            xmllist &= "<BANKALLOCATIONS.LIST>" & vbNewLine
                            xmllist &= "<DATE>" & amount & "</DATE>" & vbNewLine
                            xmllist &= "<INSTRUMENTDATE>" & supinvdate & "</INSTRUMENTDATE>" & vbNewLine
                            xmllist &= "<NAME>" & chequeno & " " & vdate & "</NAME>" & vbNewLine
                            xmllist &= "<TRANSACTIONTYPE>" & trasactiontype & "</TRANSACTIONTYPE>" & vbNewLine
                            xmllist &= "<PAYMENTFAVOURING>" & ledname & "</PAYMENTFAVOURING>" & vbNewLine
                            xmllist &= "<INSTRUMENTNUMBER>" & chequeno & "</INSTRUMENTNUMBER>" & vbNewLine
                            xmllist &= "<BANKERSDATE>" & valuedate & "</BANKERSDATE>" & vbNewLine
                            xmllist &= "<PAYMENTMODE>Transacted</PAYMENTMODE>" & vbNewLine
                            xmllist &= "<BANKPARTYNAME>" & ledname & "</BANKPARTYNAME>" & vbNewLine
                            xmllist &= "<AMOUNT>" & Tmp_amnt & "</AMOUNT>" & vbNewLine
                            xmllist &= "</BANKALLOCATIONS.LIST>" & vbNewLine
                            xmllist &= "</ALLLEDGERENTRIES.LIST>" & vbNewLine
                        End If
                    ElseIf vchtype = "Contra" Then

                        ' Contra checks the credit side first, because that check points crname at
                        ' this row's own ledger. The snapshot on the next line must see that
                        ' assignment.
                        If CStr(qty) = "" Or CStr(qty) = "0" Then
                            Tmp_amnt = rate
                            listcrname_org = "No"
                            crname = ledname
                            PartyLedgerName = ledname
                            ispartyledger = "Yes"
                        End If
                        ' tmp_crname is taken between the two tests. For a credit row it holds
                        ' this row's ledger. For a debit row it holds the crname left by earlier
                        ' rows, or BankName if none set it. Only the Else layout writes it, as
                        ' BANKNAME.
                        Dim tmp_crname As String = crname
                        If CStr(rate) = "" Or CStr(rate) = "0" Then
                            Tmp_amnt = -qty
                            listcrname_org = "Yes"
                            ispartyledger = "Yes"
                        End If
                        ' This branch runs while crname is set, and LEDGERNAME is this row's
                        ' Led_Name.
                        If crname <> "" Then


                            xmllist &= "<ALLLEDGERENTRIES.LIST>" & vbNewLine
                            xmllist &= "<LEDGERNAME>" & ledname & "</LEDGERNAME>" & vbNewLine
                            xmllist &= "<ISDEEMEDPOSITIVE>" & listcrname_org & "</ISDEEMEDPOSITIVE>" & vbNewLine
                            xmllist &= "<ISPARTYLEDGER>" & ispartyledger & "</ISPARTYLEDGER>" & vbNewLine
                            xmllist &= "<AMOUNT>" & Tmp_amnt & "</AMOUNT>" & vbNewLine
                            ' The two Contra layouts differ only here and in BANKNAME. This one
                            ' writes ISLASTDEEMEDPOSITIVE "No" and has no BANKNAME element.
                            xmllist &= "<ISLASTDEEMEDPOSITIVE>" & "No" & "</ISLASTDEEMEDPOSITIVE>" & vbNewLine
                            xmllist &= "<BANKALLOCATIONS.LIST>" & vbNewLine
                            xmllist &= "<DATE>" & amount & "</DATE>" & vbNewLine
                            xmllist &= "<NAME>" & chequeno & " " & vdate & "</NAME>" & vbNewLine

                            xmllist &= "<TRANSACTIONTYPE>" & trasactiontype & "</TRANSACTIONTYPE>" & vbNewLine
                            xmllist &= "<PAYMENTMODE>Transacted</PAYMENTMODE>" & vbNewLine
                            xmllist &= "<AMOUNT>" & Tmp_amnt & "</AMOUNT>" & vbNewLine

                            xmllist &= "</BANKALLOCATIONS.LIST>" & vbNewLine
                            xmllist &= "</ALLLEDGERENTRIES.LIST>" & vbNewLine
                        Else
                            ' This layout writes ISLASTDEEMEDPOSITIVE "Yes" and adds BANKNAME from
                            ' tmp_crname. It has no INSTRUMENTNUMBER, BANKERSDATE or party fields,
                            ' and neither Contra layout has them.
                            xmllist &= "<ALLLEDGERENTRIES.LIST>" & vbNewLine
                            xmllist &= "<LEDGERNAME>" & ledname & "</LEDGERNAME>" & vbNewLine
                            xmllist &= "<ISDEEMEDPOSITIVE>" & listcrname_org & "</ISDEEMEDPOSITIVE>" & vbNewLine
                            xmllist &= "<ISPARTYLEDGER>" & ispartyledger & "</ISPARTYLEDGER>" & vbNewLine
                            xmllist &= "<AMOUNT>" & Tmp_amnt & "</AMOUNT>" & vbNewLine
                            xmllist &= "<ISLASTDEEMEDPOSITIVE>" & "Yes" & "</ISLASTDEEMEDPOSITIVE>" & vbNewLine
                            xmllist &= "<BANKALLOCATIONS.LIST>" & vbNewLine
                            xmllist &= "<DATE>" & amount & "</DATE>" & vbNewLine
                            xmllist &= "<NAME>" & chequeno & " " & vdate & "</NAME>" & vbNewLine

                            xmllist &= "<TRANSACTIONTYPE>" & trasactiontype & "</TRANSACTIONTYPE>" & vbNewLine
                            xmllist &= "<PAYMENTMODE>Transacted</PAYMENTMODE>" & vbNewLine
                            xmllist &= "<BANKNAME>" & tmp_crname & "</BANKNAME>" & vbNewLine
                            xmllist &= "<AMOUNT>" & Tmp_amnt & "</AMOUNT>" & vbNewLine

                            xmllist &= "</BANKALLOCATIONS.LIST>" & vbNewLine
                            xmllist &= "</ALLLEDGERENTRIES.LIST>" & vbNewLine
                        End If

                    End If

                    ' Closing here depends on the next grid row's number. A voucher left open
                    ' because that row is skipped is closed by the next header or after the loop.
                    vchnumprev = vchnumber
                    ' The voucher closes when the next grid row carries a different number,
                    ' whether or not that row will be kept. For numbers 7, 7, 8, row one sees 7
                    ' and stays open, while row two sees 8 and closes. On the last row vchnumnext
                    ' is "", so any non-empty number closes.
                    If vchnumprev <> vchnumnext Then
                        xmllist &= " </VOUCHER>" & vbNewLine
                        vchopen = False
                    End If
                End If
            Next

            ' This closes a voucher left open when the last kept row was followed only by skipped
            ' rows with the same number. Without it, the envelope would lack a closing VOUCHER
            ' tag.
            If vchopen Then
                xmllist &= " </VOUCHER>" & vbNewLine
            End If
            ' xmllist is empty only when no row passed the keep test. The method then reports this
            ' and returns before the envelope is finished or any file is written.
            If xmllist = "" Then
                GlobalVariable1.EndPrb()
                MessageBox.Show("Cells cannot be empty.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' The collected voucher blocks are inserted between the opening TALLYMESSAGE tag
            ' written in the header and the closing tags that follow.
            xmlstr &= xmllist
            xmlstr &= "</TALLYMESSAGE>" & vbNewLine
            xmlstr &= "</DATA>" & vbNewLine
            xmlstr &= "</BODY>" & vbNewLine
            xmlstr &= "</ENVELOPE>"
            ' When rb_NewWB is not checked, the envelope is built but discarded. The method then
            ' goes straight to the shared clean-up below without showing a message.
            If rb_NewWB.Checked = True Then
                ' An existing file at xmlpath is never overwritten. The user is told it exists and
                ' the method returns.
                If Not File.Exists(xmlpath) Then
                    ' File.WriteAllText with no encoding argument writes UTF-8 without a
                    ' byte-order mark and creates or replaces the file in one call.
                    File.WriteAllText(xmlpath, xmlstr)
                    GlobalVariable1.EndPrb()
                    MessageBox.Show("Bank Statements are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    GlobalVariable1.EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

            End If
            ' This is reached after a successful write or when rb_NewWB is unchecked. After a
            ' write, EndPrb has already been called once on the branch above.
            GlobalVariable1.EndPrb()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Catch ex As Exception
            ' On any exception that escapes the per-cell handlers, such as a failed file write,
            ' the host application's alert and screen-updating flags are restored first. The
            ' progress helper is then ended and the exception message is shown.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            GlobalVariable1.EndPrb()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
