' Turns the rows of the dgv_PreviewData grid into one voucher-import XML document and, when
' rb_NewWB is checked, writes it to xmlpath. The single method reads each grid row into per-row
' text and number fields and escapes the text fields. It appends XML only for rows that have a
' voucher type, a ledger, a parsable date and a non-zero debit or credit. Adjacent kept rows that
' share a VchNumber go into one VOUCHER element: the first row opens it with the header fields,
' and each row adds one ledger entry shaped by its VchType. BankName, the carried-over LnName and
' the tail of the accumulated text decide how entries are built and when a voucher is closed.
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.IO
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports cm = System.Windows.Forms.Cursors

Imports Newtonsoft.Json
Imports System.Security.Cryptography

Imports Excel5 = Microsoft.Office.Core
Imports System.Linq
Imports System.Xml.Serialization
Imports System.Web
Imports Microsoft.Office.Tools.Excel

Partial Public Class Frm_PreviewSales
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one XML import file from the rows of dgv_PreviewData. Each row adds a ledger entry to
    ''' the voucher named by its VchNumber. The file is written to xmlpath only when rb_NewWB is
    ''' checked and no file exists there yet. Any exception ends the export with a message.
    ''' </summary>
    Protected Sub import_BankStatements_From_DataTable_to_Tally()
        Dim rtype As Double
        Try
            Dim bpartyledger, VchDateC, Bvchtype, LnName, bpIsParty, Trntype, Payfavour, RefBill, BTrnType, Partylname As String
            Dim BSAddress, BSCountryofResidence, StateName, bsGstIn, BSPanNo, BSCstNo, BSBuyerName, BSVattinno, BSPLaceOfSupply As String
            Dim BSCostCenter, BSsupplierdate, reconedDate, BSsupplierinvno, bsadvancereceipt, BsGstregType As String
            Dim BVchNo As String = vbNullString
            ' Debit of the current row; BPRTAmt holds the credit. The row filter needs at least
            ' one of them non-zero, and the voucher-type branches read a zero on one side as the
            ' row's direction.
            Dim BPTAmts As Double = 1
            Dim vchnarration As String = vbNullString
            Dim BPRTAmt As Double = 1
            ' Signed amount written to every AMOUNT tag: a debit goes out negated and a credit
            ' positive. Like BPaifvr and bothaccamt, it is not reset per row, so a row with both
            ' debit and credit non-zero reuses whatever the last row that set them left behind.
            Dim bankneffectamt As Double = 1
            Dim CheckCount As Integer = vbNullString
            Dim BPaifvr As String = vbNullString
            Dim bothaccamt As String = vbNullString
            Dim ChkCount As Integer = 1
            Dim BSSLDATE As DateTime = Nothing
            Dim VchDateTimes As DateTime = Nothing
            Dim BSValueDate As DateTime = Nothing
            Dim TaxAdjustment As String = vbNullString
            Dim suppldate As DateTime = Nothing

            ' Holds every voucher built so far as one string. Whether a voucher is still open is
            ' not tracked separately but read from the tail of this text, so whenever no voucher
            ' is open it must end with the exact closing line " </VOUCHER>" plus vbNewLine.
            Dim vouchers As String = ""

            ' Envelope prefix up to the opening TALLYMESSAGE. The matching closing tags are
            ' appended only after the voucher text, so every voucher lands inside this one
            ' message.
            Dim headers = "<ENVELOPE>" & vbNewLine
            headers = headers & "<HEADER>" & vbNewLine
            headers = headers & "<VERSION>1</VERSION>" & vbNewLine
            headers = headers & "<TALLYREQUEST>Import</TALLYREQUEST>" & vbNewLine
            headers = headers & "<TYPE>Data</TYPE>" & vbNewLine
            headers = headers & "<ID>Vouchers</ID>" & vbNewLine
            headers = headers & "</HEADER>" & vbNewLine
            headers = headers & "<BODY>" & vbNewLine
            headers = headers & "<DESC>" & vbNewLine
            headers = headers & "<STATICVARIABLES>" & vbNewLine
            headers = headers & "<IMPORTDUPS>@@DUPIGNORECOMBINE</IMPORTDUPS>" & vbNewLine
            headers = headers & "</STATICVARIABLES>" & vbNewLine
            headers = headers & "</DESC>" & vbNewLine
            headers = headers & "<DATA>" & vbNewLine
            headers = headers & "<TALLYMESSAGE>" & vbNewLine

            ' VchNumTmp keeps the VchNumber of the last row that passed the filter, and VchNumNext
            ' keeps the number on the grid row after the current one. Together they decide when a
            ' voucher is opened and when it is closed.
            Dim VchNumTmp As String = vbNullString
            Dim VchNumNext As String = vbNullString

            ' LnName starts as the bank ledger and is not reset per row. The Payment and Receipt
            ' branches overwrite it on credit-only rows, the Contra branch on credit-only and
            ' debit-only rows, and later Contra rows read that value.
            LnName = BankName

            ' Rows are grouped into vouchers by adjacency. Rows with the same VchNumber share one
            ' voucher only when no grid row with a different number sits between them, even a row
            ' that is later filtered out.
            For i As Integer = 0 To dgv_PreviewData.Rows.Count - 1

                ' Every per-row field is reset here. Each cell read below sits in its own Try, and
                ' a failed read leaves the field untouched. Without this reset, a blank or missing
                ' cell would carry the previous row's value into this one.
                vchnarration = ""
                bpartyledger = ""
                Bvchtype = ""
                BVchNo = ""
                VchNumNext = ""
                BPTAmts = 0
                BPRTAmt = 0
                bpIsParty = ""
                Trntype = ""
                Payfavour = ""
                RefBill = ""
                BTrnType = ""
                VchDateC = ""
                bsadvancereceipt = ""
                Partylname = ""
                BSVattinno = ""
                BSCstNo = ""
                BSCostCenter = ""
                BSBuyerName = ""
                BsGstregType = ""
                bsGstIn = ""
                BSPanNo = ""
                BSAddress = ""
                StateName = ""
                BSCountryofResidence = ""
                BSPLaceOfSupply = ""
                BSsupplierinvno = ""
                BSsupplierdate = ""
                reconedDate = ""
                ' Nothing for a DateTime is its minimum value, which the checks below use as the
                ' marker for no date.
                VchDateTimes = Nothing
                BSValueDate = Nothing

                Try
                    ' CDate parses the text by the current culture's rules. If parsing fails,
                    ' VchDateTimes stays at Nothing.
                    VchDateTimes = CDate(dgv_PreviewData.Rows(i).Cells("TrDate").Value.ToString())
                Catch ex As Exception
                End Try

                Try
                    ' With no parsed date VchDateC stays empty, and the row filter further down
                    ' then skips the whole row.
                    If VchDateTimes = Nothing Then Exit Try
                    Dim YearDigit As String = VchDateTimes.Year.ToString
                    Dim MonthDigit As String = VchDateTimes.Month.ToString
                    Dim DayDigit As String = VchDateTimes.Day.ToString
                    ' Builds yyyyMMdd by hand: single-digit months and days get a leading zero, so
                    ' month 3 and day 7 become 03 and 07, and the text ends in 0307 after the year
                    ' digits.
                    If Len(MonthDigit) = 1 Then
                        VchDateC = YearDigit + "0" + MonthDigit
                    Else
                        VchDateC = YearDigit + MonthDigit
                    End If
                    If Len(DayDigit) = 1 Then
                        VchDateC = VchDateC + "0" + DayDigit
                    Else
                        VchDateC = VchDateC + DayDigit
                    End If
                Catch ex As Exception
                End Try

                Try
                    ' Led_Name is the ledger each row posts to. Payment and Receipt compare it
                    ' with BankName to choose between a plain entry and a bank entry.
                    bpartyledger = dgv_PreviewData.Rows(i).Cells("Led_Name").Value.ToString()
                Catch ex As Exception
                End Try

                Try
                    Bvchtype = dgv_PreviewData.Rows(i).Cells("VchType").Value.ToString()
                Catch ex As Exception
                End Try
                Try
                    ' VchNumber groups rows into vouchers. Two neighbouring rows with empty
                    ' numbers compare equal, so they also end up in one voucher.
                    BVchNo = dgv_PreviewData.Rows(i).Cells("VchNumber").Value.ToString()
                Catch ex As Exception
                End Try
                Try
                    ' Looks one row ahead for the voucher-closing test. On the last row Rows(i +
                    ' 1) is out of range, the exception is swallowed and VchNumNext stays empty,
                    ' so a voucher with a non-empty number is closed there.
                    VchNumNext = dgv_PreviewData.Rows(i + 1).Cells("VchNumber").Value.ToString()
                Catch ex As Exception
                End Try
                Try
                    ' Assigning the cell text to a Double converts it implicitly. A blank or
                    ' non-numeric cell throws, and the amount stays at the 0 set for this row,
                    ' which the filter and the branches treat as no amount on that side.
                    BPTAmts = dgv_PreviewData.Rows(i).Cells("Debit").Value.ToString()
                Catch ex As Exception
                End Try
                Try
                    BPRTAmt = dgv_PreviewData.Rows(i).Cells("Credit").Value.ToString()
                Catch ex As Exception
                End Try
                Try
                    BTrnType = dgv_PreviewData.Rows(i).Cells("TransType").Value.ToString()
                Catch ex As Exception
                End Try
                Try
                    vchnarration = dgv_PreviewData.Rows(i).Cells("Narration").Value.ToString()
                Catch ex As Exception
                End Try
                Try
                    ' reconedDate goes into INSTRUMENTDATE and BANKERSDATE in yyyyMMdd form. The
                    ' allocation NAME instead takes CStr(BSValueDate), which follows the current
                    ' culture's date format.
                    BSValueDate = CDate(dgv_PreviewData.Rows(i).Cells("ValueDate").Value.ToString())
                    ' A failed CDate jumps straight to the Catch, so reconedDate stays empty and
                    ' BSValueDate keeps Nothing for this row.
                    If BSValueDate <> Nothing Then
                        Dim YearDigit As String = BSValueDate.Year.ToString
                        Dim MonthDigit As String = BSValueDate.Month.ToString
                        Dim DayDigit As String = BSValueDate.Day.ToString
                        If Len(MonthDigit) = 1 Then
                            reconedDate = YearDigit + "0" + MonthDigit
                        Else
                            reconedDate = YearDigit + MonthDigit
                        End If
                        If Len(DayDigit) = 1 Then
                            reconedDate = reconedDate + "0" + DayDigit
                        Else
                            reconedDate = reconedDate + DayDigit
                        End If
                    End If
                Catch ex As Exception
                End Try

                Try
                    ' ChequeNo fills INSTRUMENTNUMBER and, together with the value date, the bank
                    ' allocation NAME.
                    Payfavour = dgv_PreviewData.Rows(i).Cells("ChequeNo").Value.ToString()
                Catch ex As Exception
                End Try

                Try
                    Partylname = dgv_PreviewData.Rows(i).Cells("PartyLedgerName").Value.ToString()
                Catch ex As Exception
                End Try

                Try
                    BSAddress = dgv_PreviewData.Rows(i).Cells("Address").Value.ToString()
                Catch ex As Exception
                End Try

                Try
                    StateName = dgv_PreviewData.Rows(i).Cells("StateName").Value.ToString()
                Catch ex As Exception
                End Try

                Try
                    BSCountryofResidence = dgv_PreviewData.Rows(i).Cells("Country").Value.ToString()
                Catch ex As Exception
                End Try

                Try
                    bsGstIn = dgv_PreviewData.Rows(i).Cells("GSTIN").Value.ToString()
                Catch ex As Exception
                End Try

                Try
                    BSPanNo = dgv_PreviewData.Rows(i).Cells("PAN").Value.ToString()
                Catch ex As Exception
                End Try

                Try
                    BSPLaceOfSupply = dgv_PreviewData.Rows(i).Cells("PlaceOfSupply").Value.ToString()
                Catch ex As Exception
                End Try

                Try
                    BSCstNo = dgv_PreviewData.Rows(i).Cells("CSTNo").Value.ToString()
                Catch ex As Exception
                End Try

                Try
                    BSVattinno = dgv_PreviewData.Rows(i).Cells("VATTinNo").Value.ToString()
                Catch ex As Exception
                End Try

                Try
                    BSCostCenter = dgv_PreviewData.Rows(i).Cells("Cost Centre").Value.ToString()
                Catch ex As Exception
                End Try

                Try
                    ' SupplierDate goes through the same parse and zero-padding as the voucher
                    ' date to fill BASICDATETIMEOFINVOICE. suppldate itself is not reset per row,
                    ' but a failed parse skips the formatting, so BSsupplierdate stays empty.
                    suppldate = CDate(dgv_PreviewData.Rows(i).Cells("SupplierDate").Value.ToString())
                    If suppldate <> Nothing Then
                        Dim YearDigit As String = suppldate.Year.ToString
                        Dim MonthDigit As String = suppldate.Month.ToString
                        Dim DayDigit As String = suppldate.Day.ToString
                        If Len(MonthDigit) = 1 Then
                            BSsupplierdate = YearDigit + "0" + MonthDigit
                        Else
                            BSsupplierdate = YearDigit + MonthDigit
                        End If
                        If Len(DayDigit) = 1 Then
                            BSsupplierdate = BSsupplierdate + "0" + DayDigit
                        Else
                            BSsupplierdate = BSsupplierdate + DayDigit
                        End If
                    End If
                Catch ex As Exception
                End Try

                Try
                    BSsupplierinvno = dgv_PreviewData.Rows(i).Cells("SupplierInvoice").Value.ToString()
                Catch ex As Exception
                End Try

                Try
                    bsadvancereceipt = dgv_PreviewData.Rows(i).Cells("IsAdvanceReceipt").Value.ToString()
                Catch ex As Exception
                End Try

                Try
                    ' This cell is assigned without ToString and relies on implicit conversion to
                    ' String. If that conversion throws, the field stays at its empty reset value.
                    BsGstregType = dgv_PreviewData.Rows(i).Cells("GSTRegisterationType").Value
                Catch ex As Exception
                End Try

                Try
                    BSBuyerName = dgv_PreviewData.Rows(i).Cells("BuyerName").Value.ToString()
                Catch ex As Exception
                End Try

                ' The ampersand must be escaped before the quote. Done the other way round, each
                ' "&quot;" would be turned into "&amp;quot;".
                vchnarration = vchnarration.Replace("&", "&amp;")
                bpartyledger = bpartyledger.Replace("&", "&amp;")
                Bvchtype = Bvchtype.Replace("&", "&amp;")
                BTrnType = BTrnType.Replace("&", "&amp;")
                ' Party name, address and cheque number are escaped for the ampersand and the
                ' angle brackets in one chain, with the ampersand first for the same reason as the
                ' narration.
                Partylname = Partylname.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
                BSAddress = BSAddress.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
                Payfavour = Payfavour.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
                vchnarration = vchnarration.Replace("<", "&lt;").Replace(">", "&gt;")
                bpartyledger = bpartyledger.Replace("<", "&lt;").Replace(">", "&gt;")

                vchnarration = vchnarration.Replace("""", "&quot;")
                bpartyledger = bpartyledger.Replace("""", "&quot;")
                Bvchtype = Bvchtype.Replace("""", "&quot;")
                BTrnType = BTrnType.Replace("""", "&quot;")

                ' Only the text yes, compared without regard to letter case, marks an advance
                ' receipt. Otherwise TaxAdjustment is Nothing, which string concatenation treats
                ' as empty, so the TAXADJUSTMENT element is written empty.
                If LCase(bsadvancereceipt) = LCase("Yes") Then
                    TaxAdjustment = "Advance Receipt"
                Else
                    TaxAdjustment = Nothing
                End If

                ' A row contributes XML only if it has a voucher type, a ledger name, a date that
                ' parsed, and a non-zero debit or credit. A skipped row writes nothing and does
                ' not update VchNumTmp. Its VchNumber still serves as the look-ahead number for
                ' the row before it.
                If Bvchtype <> "" And bpartyledger <> "" And VchDateC <> "" And (BPTAmts <> 0 Or BPRTAmt <> 0) Then

                    Select Case rtype

                        Case 2
                            vouchers = vouchers + "<VOUCHER>" + vbNewLine
                            vouchers = vouchers + "<DATE>" + VchDateC + "</DATE>" + vbNewLine
                            vouchers = vouchers + "<PARTYNAME>" + Partylname + "</PARTYNAME>" + vbNewLine
                            vouchers = vouchers + "<ADDRESS>" + BSAddress + "</ADDRESS>" + vbNewLine
                            vouchers = vouchers + "<NARRATION>" + vchnarration + "</NARRATION>" + vbNewLine
                            vouchers = vouchers + "<VOUCHERTYPENAME>" + Bvchtype + "</VOUCHERTYPENAME>" + vbNewLine
                            vouchers = vouchers + "<VOUCHERNUMBER>" + BVchNo + "</VOUCHERNUMBER>" + vbNewLine
                            vouchers = vouchers + "<PARTYLEDGERNAME>" + Partylname + "</PARTYLEDGERNAME>" + vbNewLine
                            vouchers = vouchers + "<PARTYGSTIN>" + bsGstIn + "</PARTYGSTIN>" + vbNewLine
                            vouchers = vouchers + "<GSTREGISTRATIONTYPE>" + BsGstregType + "</GSTREGISTRATIONTYPE>" + vbNewLine
                            vouchers = vouchers + "<STATENAME>" + StateName + "</STATENAME>" + vbNewLine
                            vouchers = vouchers + "<COUNTRYOFRESIDENCE>" + BSCountryofResidence + "</COUNTRYOFRESIDENCE>" + vbNewLine
                            vouchers = vouchers + "<PLACEOFSUPPLY>" + BSPLaceOfSupply + "</PLACEOFSUPPLY>" + vbNewLine
                            vouchers = vouchers + "<COSTCENTRENAME>" + BSCostCenter + "</COSTCENTRENAME>" + vbNewLine
                            vouchers = vouchers + "<BASICBUYERSSALESTAXNO>" + BSVattinno + "</BASICBUYERSSALESTAXNO>" + vbNewLine
                            vouchers = vouchers + "<BASICBUYERNAME>" + BSBuyerName + "</BASICBUYERNAME>" + vbNewLine
                            vouchers = vouchers + "<BUYERSPANNUMBER>" + BSPanNo + "</BUYERSPANNUMBER>" + vbNewLine
                            vouchers = vouchers + "<BUYERSCSTNUMBER>" + BSCstNo + "</BUYERSCSTNUMBER>" + vbNewLine
                            vouchers = vouchers + "<REFERENCE>" + BSsupplierinvno + "</REFERENCE>" + vbNewLine
                            vouchers = vouchers + "<BASICDATETIMEOFINVOICE>" + BSsupplierdate + "</BASICDATETIMEOFINVOICE>" + vbNewLine
                            vouchers = vouchers + "<TAXADJUSTMENT>" + TaxAdjustment + "</TAXADJUSTMENT>" + vbNewLine
                            vouchers = vouchers + "<FBTPAYMENTTYPE>Default</FBTPAYMENTTYPE>" + vbNewLine
                            vouchers = vouchers + "<PERSISTEDVIEW>Accounting Voucher View</PERSISTEDVIEW>" + vbNewLine
                            vouchers = vouchers + "<EFFECTIVEDATE>" + VchDateC + "</EFFECTIVEDATE>" + vbNewLine
                            vouchers = vouchers + "<HASCASHFLOW>Yes</HASCASHFLOW>" + vbNewLine
                            vouchers = vouchers + "<ISVATDUTYPAID>Yes</ISVATDUTYPAID>" + vbNewLine

                        Case Else
                            ' VchOpen is true when some voucher text exists and does not end with
                            ' the closing line, meaning the last voucher started has not been
                            ' closed yet.
                            Dim VchOpen As Boolean = vouchers <> "" And Not vouchers.EndsWith(" </VOUCHER>" + vbNewLine)
                            ' A new voucher starts when this row's number differs from the last
                            ' kept row's or none is open. With numbers 1, 1, 2: row one opens
                            ' voucher 1. Row two matches it, so it only adds its entry and, seeing
                            ' 2 next, closes the voucher. Row three finds nothing open and opens
                            ' voucher 2, which the last-row look-ahead closes.
                            If VchNumTmp <> BVchNo Or Not VchOpen Then
                                ' Reached when the previous voucher was left open, for instance
                                ' because the row after it had the same number but was filtered
                                ' out. That voucher is closed before the new one begins.
                                If VchOpen Then vouchers = vouchers + " </VOUCHER>" + vbNewLine
                                vouchers = vouchers + "<VOUCHER>" + vbNewLine
                                ' Header fields come only from the row that opens the voucher.
                                ' Later rows with the same number contribute just their ledger
                                ' entry, and their party, address and narration are not written.
                                vouchers = vouchers + "<DATE>" + VchDateC + "</DATE>" + vbNewLine
                                vouchers = vouchers + "<PARTYNAME>" + Partylname + "</PARTYNAME>" + vbNewLine
                                vouchers = vouchers + "<ADDRESS>" + BSAddress + "</ADDRESS>" + vbNewLine
                                vouchers = vouchers + "<NARRATION>" + vchnarration + "</NARRATION>" + vbNewLine
                                vouchers = vouchers + "<VOUCHERTYPENAME>" + Bvchtype + "</VOUCHERTYPENAME>" + vbNewLine
                                vouchers = vouchers + "<VOUCHERNUMBER>" + BVchNo + "</VOUCHERNUMBER>" + vbNewLine
                                vouchers = vouchers + "<PARTYLEDGERNAME>" + Partylname + "</PARTYLEDGERNAME>" + vbNewLine
                                vouchers = vouchers + "<PARTYGSTIN>" + bsGstIn + "</PARTYGSTIN>" + vbNewLine
                                vouchers = vouchers + "<GSTREGISTRATIONTYPE>" + BsGstregType + "</GSTREGISTRATIONTYPE>" + vbNewLine
                                vouchers = vouchers + "<STATENAME>" + StateName + "</STATENAME>" + vbNewLine
                                vouchers = vouchers + "<COUNTRYOFRESIDENCE>" + BSCountryofResidence + "</COUNTRYOFRESIDENCE>" + vbNewLine
                                vouchers = vouchers + "<PLACEOFSUPPLY>" + BSPLaceOfSupply + "</PLACEOFSUPPLY>" + vbNewLine
                                vouchers = vouchers + "<COSTCENTRENAME>" + BSCostCenter + "</COSTCENTRENAME>" + vbNewLine
                                vouchers = vouchers + "<BASICBUYERSSALESTAXNO>" + BSVattinno + "</BASICBUYERSSALESTAXNO>" + vbNewLine
                                vouchers = vouchers + "<BASICBUYERNAME>" + BSBuyerName + "</BASICBUYERNAME>" + vbNewLine
                                vouchers = vouchers + "<BUYERSPANNUMBER>" + BSPanNo + "</BUYERSPANNUMBER>" + vbNewLine
                                vouchers = vouchers + "<BUYERSCSTNUMBER>" + BSCstNo + "</BUYERSCSTNUMBER>" + vbNewLine
                                vouchers = vouchers + "<REFERENCE>" + BSsupplierinvno + "</REFERENCE>" + vbNewLine
                                vouchers = vouchers + "<BASICDATETIMEOFINVOICE>" + BSsupplierdate + "</BASICDATETIMEOFINVOICE>" + vbNewLine
                                vouchers = vouchers + "<TAXADJUSTMENT>" + TaxAdjustment + "</TAXADJUSTMENT>" + vbNewLine
                                vouchers = vouchers + "<FBTPAYMENTTYPE>Default</FBTPAYMENTTYPE>" + vbNewLine
                                vouchers = vouchers + "<PERSISTEDVIEW>Accounting Voucher View</PERSISTEDVIEW>" + vbNewLine
                                vouchers = vouchers + "<EFFECTIVEDATE>" + VchDateC + "</EFFECTIVEDATE>" + vbNewLine
                                vouchers = vouchers + "<HASCASHFLOW>Yes</HASCASHFLOW>" + vbNewLine
                                vouchers = vouchers + "<ISVATDUTYPAID>Yes</ISVATDUTYPAID>" + vbNewLine
                            End If
                    End Select

                    ' Only the types Payment, Receipt and Contra add a ledger entry. A row with
                    ' any other type still opens or joins a voucher but adds no entry of its own.
                    Select Case Bvchtype
                        Case "Payment"

                            ' CStr of a Double never yields an empty string, so each test simply
                            ' asks whether the amount is zero. A zero credit makes the row a
                            ' debit: a debit of 500 goes out as -500 with ISDEEMEDPOSITIVE Yes.
                            ' When both amounts are non-zero, neither block runs.
                            If CStr(BPRTAmt) = "" Or CStr(BPRTAmt) = "0" Then
                                bankneffectamt = -BPTAmts
                                BPaifvr = "Yes"
                                bpIsParty = "No"
                                bothaccamt = "No"
                            End If

                            ' A zero debit makes the row a credit, written as a positive amount
                            ' with ISDEEMEDPOSITIVE No and the ledger marked as party. LnName
                            ' moves to this ledger, and later Contra rows may read that value.
                            If CStr(BPTAmts) = "" Or CStr(BPTAmts) = "0" Then
                                bankneffectamt = BPRTAmt
                                BPaifvr = "No"
                                Partylname = bpartyledger
                                LnName = bpartyledger
                                bpIsParty = "Yes"
                                bothaccamt = "No"
                            End If

                            ' A row whose ledger is not BankName becomes a plain ledger entry. The
                            ' bank's own row instead gets an entry with a bank allocation.
                            If bpartyledger <> BankName Then
                                vouchers = vouchers + "<ALLLEDGERENTRIES.LIST>" + vbNewLine
                                vouchers = vouchers + "<LEDGERNAME>" + bpartyledger + "</LEDGERNAME>" + vbNewLine
                                vouchers = vouchers + "<ISDEEMEDPOSITIVE>" + BPaifvr + "</ISDEEMEDPOSITIVE>" + vbNewLine
                                vouchers = vouchers + "<ISPARTYLEDGER>" + bpIsParty + "</ISPARTYLEDGER>" + vbNewLine
                                vouchers = vouchers + "<AMOUNT>" + CStr(bankneffectamt) + "</AMOUNT>" + vbNewLine
                                If RefBill <> "" Then
                                    vouchers = vouchers + "<BILLALLOCATIONS.LIST>" + vbNewLine
                                    vouchers = vouchers + "<NAME>" + RefBill + "</NAME>" + vbNewLine
                                    vouchers = vouchers + "<BILLTYPE>New Ref</BILLTYPE>" + vbNewLine
                                    vouchers = vouchers + "<TDSDEDUCTEEISSPECIALRATE>No</TDSDEDUCTEEISSPECIALRATE>" + vbNewLine
                                    vouchers = vouchers + "<AMOUNT>" + CStr(bankneffectamt) + "</AMOUNT>" + vbNewLine
                                    vouchers = vouchers + "</BILLALLOCATIONS.LIST>" + vbNewLine
                                End If
                                vouchers = vouchers + "<LEDGERFROMITEM>No</LEDGERFROMITEM>" + vbNewLine
                                vouchers = vouchers + "</ALLLEDGERENTRIES.LIST>" + vbNewLine
                            Else
                                ' Here bpartyledger equals BankName, so PAYMENTFAVOURING and
                                ' BANKPARTYNAME both carry the bank ledger's name.
                                ' ISDEEMEDPOSITIVE takes bothaccamt, which each Payment block sets
                                ' to No, while the AMOUNT sign still follows debit or credit.
                                vouchers = vouchers + "<ALLLEDGERENTRIES.LIST>" + vbNewLine
                                vouchers = vouchers + "<LEDGERNAME>" + BankName + "</LEDGERNAME>" + vbNewLine
                                vouchers = vouchers + "<ISDEEMEDPOSITIVE>" + bothaccamt + "</ISDEEMEDPOSITIVE>" + vbNewLine
                                vouchers = vouchers + "<ISPARTYLEDGER>" + bpIsParty + "</ISPARTYLEDGER>" + vbNewLine
                                ' CStr formats the Double by the current culture, so the decimal
                                ' separator in AMOUNT follows the machine's settings.
                                vouchers = vouchers + "<AMOUNT>" + CStr(bankneffectamt) + "</AMOUNT>" + vbNewLine
                                vouchers = vouchers + "<BANKALLOCATIONS.LIST>" + vbNewLine
                                vouchers = vouchers + "<DATE>" + VchDateC + "</DATE>" + vbNewLine
                                ' INSTRUMENTDATE and BANKERSDATE are written empty when the row
                                ' has no parsable ValueDate.
                                vouchers = vouchers + "<INSTRUMENTDATE>" + reconedDate + "</INSTRUMENTDATE>" + vbNewLine
                                vouchers = vouchers + "<NAME>" + Payfavour + " " + CStr(BSValueDate) + "</NAME>" + vbNewLine
                                vouchers = vouchers + "<TRANSACTIONTYPE>" + BTrnType + "</TRANSACTIONTYPE>" + vbNewLine
                                vouchers = vouchers + "<PAYMENTFAVOURING>" + bpartyledger + "</PAYMENTFAVOURING>" + vbNewLine
                                vouchers = vouchers + "<INSTRUMENTNUMBER>" + Payfavour + "</INSTRUMENTNUMBER>" + vbNewLine
                                vouchers = vouchers + "<BANKERSDATE>" + reconedDate + "</BANKERSDATE>" + vbNewLine
                                vouchers = vouchers + "<PAYMENTMODE>Transacted</PAYMENTMODE>" + vbNewLine
                                vouchers = vouchers + "<BANKPARTYNAME>" + bpartyledger + "</BANKPARTYNAME>" + vbNewLine
                                vouchers = vouchers + "<AMOUNT>" + CStr(bankneffectamt) + "</AMOUNT>" + vbNewLine
                                vouchers = vouchers + "</BANKALLOCATIONS.LIST>" + vbNewLine
                                vouchers = vouchers + "</ALLLEDGERENTRIES.LIST>" + vbNewLine
                            End If

                        Case "Receipt"

                            ' Receipt mirrors Payment with the party flags swapped: a debit-only
                            ' row is marked party Yes and a credit-only row party No. bothaccamt
                            ' is Yes in both cases, so the bank line is deemed positive whatever
                            ' the amount's sign.
                            If CStr(BPRTAmt) = "" Or CStr(BPRTAmt) = "0" Then
                                bankneffectamt = -BPTAmts
                                BPaifvr = "Yes"
                                bpIsParty = "Yes"
                                bothaccamt = "Yes"
                            End If

                            If CStr(BPTAmts) = "" Or CStr(BPTAmts) = "0" Then
                                bankneffectamt = BPRTAmt
                                BPaifvr = "No"
                                Partylname = bpartyledger
                                LnName = bpartyledger
                                bpIsParty = "No"
                                bothaccamt = "Yes"
                            End If

                            ' Same split as Payment: other ledgers get a plain entry, and the
                            ' BankName row gets the entry with the bank allocation.
                            If bpartyledger <> BankName Then
                                vouchers = vouchers + "<ALLLEDGERENTRIES.LIST>" + vbNewLine
                                vouchers = vouchers + "<LEDGERNAME>" + bpartyledger + "</LEDGERNAME>" + vbNewLine
                                vouchers = vouchers + "<ISDEEMEDPOSITIVE>" + BPaifvr + "</ISDEEMEDPOSITIVE>" + vbNewLine
                                vouchers = vouchers + "<ISPARTYLEDGER>" + bpIsParty + "</ISPARTYLEDGER>" + vbNewLine
                                vouchers = vouchers + "<AMOUNT>" + CStr(bankneffectamt) + "</AMOUNT>" + vbNewLine
                                If RefBill <> "" Then
                                    vouchers = vouchers + "<BILLALLOCATIONS.LIST>" + vbNewLine
                                    vouchers = vouchers + "<NAME>" + RefBill + "</NAME>" + vbNewLine
                                    vouchers = vouchers + "<BILLTYPE>New Ref</BILLTYPE>" + vbNewLine
                                    vouchers = vouchers + "<TDSDEDUCTEEISSPECIALRATE>No</TDSDEDUCTEEISSPECIALRATE>" + vbNewLine
                                    vouchers = vouchers + "<AMOUNT>" + CStr(bankneffectamt) + "</AMOUNT>" + vbNewLine
                                    vouchers = vouchers + "</BILLALLOCATIONS.LIST>" + vbNewLine
                                End If
                                vouchers = vouchers + "<LEDGERFROMITEM>No</LEDGERFROMITEM>" + vbNewLine
                                vouchers = vouchers + "</ALLLEDGERENTRIES.LIST>" + vbNewLine
                            Else
                                vouchers = vouchers + "<ALLLEDGERENTRIES.LIST>" + vbNewLine
                                vouchers = vouchers + "<LEDGERNAME>" + BankName + "</LEDGERNAME>" + vbNewLine
                                vouchers = vouchers + "<ISDEEMEDPOSITIVE>" + bothaccamt + "</ISDEEMEDPOSITIVE>" + vbNewLine
                                vouchers = vouchers + "<ISPARTYLEDGER>" + bpIsParty + "</ISPARTYLEDGER>" + vbNewLine
                                vouchers = vouchers + "<AMOUNT>" + CStr(bankneffectamt) + "</AMOUNT>" + vbNewLine
                                vouchers = vouchers + "<BANKALLOCATIONS.LIST>" + vbNewLine
                                vouchers = vouchers + "<DATE>" + VchDateC + "</DATE>" + vbNewLine
                                vouchers = vouchers + "<INSTRUMENTDATE>" + reconedDate + "</INSTRUMENTDATE>" + vbNewLine
                                vouchers = vouchers + "<NAME>" + Payfavour + " " + CStr(BSValueDate) + "</NAME>" + vbNewLine
                                vouchers = vouchers + "<TRANSACTIONTYPE>" + BTrnType + "</TRANSACTIONTYPE>" + vbNewLine
                                vouchers = vouchers + "<PAYMENTFAVOURING>" + bpartyledger + "</PAYMENTFAVOURING>" + vbNewLine
                                vouchers = vouchers + "<INSTRUMENTNUMBER>" + Payfavour + "</INSTRUMENTNUMBER>" + vbNewLine
                                vouchers = vouchers + "<BANKERSDATE>" + reconedDate + "</BANKERSDATE>" + vbNewLine
                                vouchers = vouchers + "<PAYMENTMODE>Transacted</PAYMENTMODE>" + vbNewLine
                                vouchers = vouchers + "<BANKPARTYNAME>" + bpartyledger + "</BANKPARTYNAME>" + vbNewLine
                                vouchers = vouchers + "<AMOUNT>" + CStr(bankneffectamt) + "</AMOUNT>" + vbNewLine
                                vouchers = vouchers + "</BANKALLOCATIONS.LIST>" + vbNewLine
                                vouchers = vouchers + "</ALLLEDGERENTRIES.LIST>" + vbNewLine
                            End If

                        Case "Contra"

                            ' A credit-only Contra row gets a positive amount and is not deemed
                            ' positive. LnName and the party name switch to this row's ledger
                            ' before LedName is read.
                            If CStr(BPTAmts) = "" Or CStr(BPTAmts) = "0" Then
                                bankneffectamt = BPRTAmt
                                BPaifvr = "No"
                                LnName = bpartyledger
                                Partylname = bpartyledger
                                bpIsParty = "Yes"
                            End If

                            ' LedName is taken between the two amount checks. On a credit-only row
                            ' it already holds the row's own ledger. On a debit-only row it holds
                            ' whatever LnName was left at: BankName at the start, or the ledger of
                            ' an earlier Payment, Receipt or Contra row. It is written
                            ' out as BANKNAME.
                            Dim LedName As String = LnName

                            ' A debit-only Contra row gets a negated amount and is deemed
                            ' positive. LnName is set to this row's ledger only after LedName was
                            ' taken, so LedName still holds the older value.
                            If CStr(BPRTAmt) = "" Or CStr(BPRTAmt) = "0" Then
                                bankneffectamt = -BPTAmts
                                BPaifvr = "Yes"
                                bpIsParty = "Yes"
                                LnName = bpartyledger
                            End If

                            ' Each amount block above sets LnName to bpartyledger, which the row
                            ' filter keeps non-empty. So a Contra row with a zero debit or credit
                            ' always takes this branch and writes its own ledger. The other branch
                            ' runs only when both amounts are non-zero and LnName still holds an
                            ' empty BankName.
                            If LnName <> "" Then
                                vouchers = vouchers + "<ALLLEDGERENTRIES.LIST>" + vbNewLine
                                vouchers = vouchers + "<LEDGERNAME>" + LnName + "</LEDGERNAME>" + vbNewLine
                                vouchers = vouchers + "<ISDEEMEDPOSITIVE>" + BPaifvr + "</ISDEEMEDPOSITIVE>" + vbNewLine
                                vouchers = vouchers + "<ISPARTYLEDGER>" + bpIsParty + "</ISPARTYLEDGER>" + vbNewLine
                                vouchers = vouchers + "<AMOUNT>" + CStr(bankneffectamt) + "</AMOUNT>" + vbNewLine
                                vouchers = vouchers + "<ISLASTDEEMEDPOSITIVE>No</ISLASTDEEMEDPOSITIVE>" + vbNewLine
                                ' Unlike the Payment and Receipt bank lines, this allocation
                                ' carries no instrument number, instrument or banker's date, or
                                ' favouring party.
                                vouchers = vouchers + "<BANKALLOCATIONS.LIST>" + vbNewLine
                                vouchers = vouchers + "<DATE>" + VchDateC + "</DATE>" + vbNewLine
                                vouchers = vouchers + "<NAME>" + Payfavour + " " + CStr(BSValueDate) + "</NAME>" + vbNewLine
                                vouchers = vouchers + "<TRANSACTIONTYPE>" + BTrnType + "</TRANSACTIONTYPE>" + vbNewLine
                                vouchers = vouchers + "<PAYMENTMODE>Transacted</PAYMENTMODE>" + vbNewLine
                                vouchers = vouchers + "<AMOUNT>" + CStr(bankneffectamt) + "</AMOUNT>" + vbNewLine
                                vouchers = vouchers + "</BANKALLOCATIONS.LIST>" + vbNewLine
                                vouchers = vouchers + "</ALLLEDGERENTRIES.LIST>" + vbNewLine
                            Else
                                vouchers = vouchers + "<ALLLEDGERENTRIES.LIST>" + vbNewLine
                                vouchers = vouchers + "<LEDGERNAME>" + bpartyledger + "</LEDGERNAME>" + vbNewLine
                                vouchers = vouchers + "<ISDEEMEDPOSITIVE>" + BPaifvr + "</ISDEEMEDPOSITIVE>" + vbNewLine
                                vouchers = vouchers + "<ISPARTYLEDGER>" + bpIsParty + "</ISPARTYLEDGER>" + vbNewLine
                                vouchers = vouchers + "<AMOUNT>" + CStr(bankneffectamt) + "</AMOUNT>" + vbNewLine
                                vouchers = vouchers + "<ISLASTDEEMEDPOSITIVE>Yes</ISLASTDEEMEDPOSITIVE>" + vbNewLine
                                vouchers = vouchers + "<BANKALLOCATIONS.LIST>" + vbNewLine
                                vouchers = vouchers + "<DATE>" + VchDateC + "</DATE>" + vbNewLine
                                vouchers = vouchers + "<NAME>" + Payfavour + " " + CStr(BSValueDate) + "</NAME>" + vbNewLine
                                vouchers = vouchers + "<TRANSACTIONTYPE>" + BTrnType + "</TRANSACTIONTYPE>" + vbNewLine
                                vouchers = vouchers + "<PAYMENTMODE>Transacted</PAYMENTMODE>" + vbNewLine
                                vouchers = vouchers + "<BANKNAME>" + LedName + "</BANKNAME>" + vbNewLine
                                vouchers = vouchers + "<AMOUNT>" + CStr(bankneffectamt) + "</AMOUNT>" + vbNewLine
                                vouchers = vouchers + "</BANKALLOCATIONS.LIST>" + vbNewLine
                                vouchers = vouchers + "</ALLLEDGERENTRIES.LIST>" + vbNewLine
                            End If
                    End Select
                    ' Updated only for kept rows, so the next kept row compares its number with
                    ' the last row that actually wrote XML.
                    VchNumTmp = BVchNo

                    ' Closes the voucher when the following grid row has another number or an
                    ' empty one, or does not exist. If the next row has the same number but is
                    ' filtered out, the voucher stays open. The next voucher start or the final
                    ' check then closes it.
                    If VchNumTmp <> VchNumNext Then vouchers = vouchers + " </VOUCHER>" + vbNewLine
                End If
            Next
            ' Final close: if the last kept row's look-ahead saw the same number on a row that was
            ' then skipped, its voucher is still open at this point.
            If vouchers <> "" And Not vouchers.EndsWith(" </VOUCHER>" + vbNewLine) Then vouchers = vouchers + " </VOUCHER>" + vbNewLine

            ' No row passed the filter, so no XML is assembled or written.
            If vouchers = "" Then
                EndPrb()
                MessageBox.Show("Cells cannot be empty.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' The vouchers go inside the single TALLYMESSAGE opened in the prefix, and the closing
            ' tags follow in reverse order of opening.
            headers = headers & vouchers
            headers = headers & "</TALLYMESSAGE>" & vbNewLine
            headers = headers & "</DATA>" & vbNewLine
            headers = headers & "</BODY>" & vbNewLine
            headers = headers & "</ENVELOPE>"

            ' With rb_NewWB unchecked, the XML is built but this method writes it nowhere.
            If rb_NewWB.Checked = True Then
                ' An existing file is never overwritten. The user is told and the method returns.
                If Not File.Exists(xmlpath) Then
                    ' WriteAllText without an encoding argument writes UTF-8 without a byte order
                    ' mark.
                    File.WriteAllText(xmlpath, headers)
                    EndPrb()
                    MessageBox.Show("Bank Statements are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If

            EndPrb()
            ' The host Excel application's DisplayAlerts and ScreenUpdating are turned back on
            ' here on the normal end and again in the Catch.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True

        Catch ex As Exception
            ' Any exception not absorbed by the per-field Try blocks, such as one raised while
            ' writing the file, ends up here. The Excel display settings are restored before the
            ' message shows ex.Message.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndPrb()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
