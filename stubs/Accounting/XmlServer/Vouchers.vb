' Part of the XML/HTTP stand-in for the accounting program (see Server.vb): vouchers read from
' MariaDB and written as VOUCHER objects (collections, voucher exports) or as Ledger Vouchers lines.
Imports System.Data
Imports System.Xml.Linq

Namespace XmlServer
    ''' <summary>
    ''' Vouchers are read from the database as a header query followed by one query per line table
    ''' (ledger, stock, bill and cost rows), grouped onto each voucher by id in date and id order.
    ''' The same condition text and arguments are reused in every one of these queries. Xml turns
    ''' one loaded voucher into a VOUCHER element, using a stock-unit map from Units. In that
    ''' element, a ledger's amount that its stock lines already carry moves under those stock lines,
    ''' and order lines show their quantity still left to invoice. The public entry points each
    ''' build a period condition, call Load and then either wrap the elements as data or flatten
    ''' display fields into row sequences that are matched by position.
    ''' </summary>
    Public Class Vch
        Public Row As DataRow
        Public Ledger As New List(Of DataRow), Inv As New List(Of DataRow), Bills As New List(Of DataRow), Costs As New List(Of DataRow)
        Public ReadOnly Property Id As Integer
            Get
                Return CInt(Row("$MasterID"))
            End Get
        End Property
        Public Function F(name As String) As String
            Return Str(Row(name))
        End Function
    End Class

    Public Module Vouchers
        ''' <summary>Vouchers matching a condition on tl_voucher v / tl_vouchertype t, with all their lines.</summary>
        Public Function Load(db As Db, cond As String, ParamArray args As Object()) As List(Of Vch)
            Const From = " FROM tl_voucher v LEFT JOIN tl_vouchertype t ON t.`$Name` = v.`$VoucherTypeName` LEFT JOIN tl_ledger p ON p.`$Name` = v.`$PartyLedgerName` WHERE "
            Dim res As New List(Of Vch)
            Dim byId As New Dictionary(Of Integer, Vch)
            For Each r As DataRow In db.Query("SELECT v.*, t.`$Parent` AS base_, p.`$LedStateName` AS state_, p.`$GSTRegistrationType` AS gstreg_, p.`$CountryName` AS country_," &
                    " p.`$Address1` AS a1_, p.`$Address2` AS a2_, p.`$Address3` AS a3_, p.`$PartyGSTIN` AS gstin_, p.`$IncomeTaxNumber` AS pan_" & From & cond & " ORDER BY v.`$Date`, v.`$MasterID`", args).Rows
                Dim v As New Vch With {.Row = r}
                res.Add(v) : byId(v.Id) = v
            Next
            If res.Count = 0 Then Return res
            For Each part In {"tl_ledgerentry", "tl_inventoryentry", "tl_billentry", "tl_costentry"}
                Dim order = If(part = "tl_ledgerentry" OrElse part = "tl_inventoryentry", ", x.`$LineNo`", "")
                ' A stock line also carries done_: the quantity of its item invoiced against its voucher as an order.
                Dim done = If(part <> "tl_inventoryentry", "", ", (SELECT COALESCE(SUM(i2.`$ActualQty`), 0) FROM tl_voucher o JOIN tl_voucher v2" &
                    " ON v2.`$BasicPurchaseOrderNo` = " & OrderNo("o") & " AND v2.`$PartyLedgerName` = o.`$PartyLedgerName` AND v2.`$IsCancelled` <> 'Yes'" &
                    " JOIN tl_inventoryentry i2 ON i2.`$VoucherID` = v2.`$MasterID` AND i2.`$StockItemName` = x.`$StockItemName` WHERE o.`$MasterID` = x.`$VoucherID`) AS done_")
                For Each r As DataRow In db.Query("SELECT x.*" & done & " FROM " & part & " x WHERE x.`$VoucherID` IN (SELECT v.`$MasterID`" & From & cond & ") ORDER BY x.`$VoucherID`" & order, args).Rows
                    Dim v As Vch = Nothing
                    If Not byId.TryGetValue(CInt(r("$VoucherID")), v) Then Continue For
                    Select Case part
                        Case "tl_ledgerentry" : v.Ledger.Add(r)
                        Case "tl_inventoryentry" : v.Inv.Add(r)
                        Case "tl_billentry" : v.Bills.Add(r)
                        Case Else : v.Costs.Add(r)
                    End Select
                Next
            Next
            Return res
        End Function

        ''' <summary>SQL: the number by which invoices name order voucher o (its reference, else its voucher number).</summary>
        Private Function OrderNo(o As String) As String
            Return "COALESCE(NULLIF(" & o & ".`$Reference`, ''), " & o & ".`$VoucherNumber`)"
        End Function

        Private Function QtyText(q As Decimal, unit As String) As String
            Return (" " & q.ToString("0.###", Inv) & " " & unit).TrimEnd()
        End Function

        ''' <summary>A VOUCHER object; listName is ALLLEDGERENTRIES.LIST or LEDGERENTRIES.LIST.</summary>
        Public Function Xml(v As Vch, listName As String, units As Dictionary(Of String, String)) As XElement
            Dim x = E("VOUCHER",
                E("DATE", Dt(CDate(v.Row("$Date")))), E("GUID", v.F("$GUID")), E("VOUCHERTYPENAME", v.F("$VoucherTypeName")),
                E("VOUCHERNUMBER", v.F("$VoucherNumber")), E("PARTYNAME", v.F("$PartyLedgerName")), E("PARTYLEDGERNAME", v.F("$PartyLedgerName")),
                E("NARRATION", v.F("$Narration")), E("REFERENCE", v.F("$Reference")), E("REFERENCEDATE", v.F("$ReferenceDate")),
                E("INSTRUMENTNUMBER", v.F("$InstrumentNumber")), E("BASICPURCHASEORDERNO", v.F("$BasicPurchaseOrderNo")),
                E("PARTYGSTIN", v.F("$PartyGSTIN")), E("PLACEOFSUPPLY", v.F("$PlaceOfSupply")), E("STATENAME", v.F("state_")),
                E("GSTREGISTRATIONTYPE", v.F("gstreg_")), E("COUNTRYOFRESIDENCE", v.F("country_")), E("ENTEREDBY", v.F("$EnteredBy")),
                E("ISINVOICE", v.F("$IsInvoice")), E("ISOPTIONAL", v.F("$IsOptional")), E("ISCANCELLED", v.F("$IsCancelled")),
                E("EFFECTIVEDATE", Dt(CDate(v.Row("$Date")))), E("ALTERID", v.F("$AlterID")), E("MASTERID", v.F("$MasterID")))
            Dim addr = E("ADDRESS.LIST")
            addr.RemoveNodes()
            For Each a In {"a1_", "a2_", "a3_"}
                If v.F(a) <> "" Then addr.Add(E("ADDRESS", v.F(a)))
            Next
            If addr.HasElements Then x.Add(addr)
            If v.F("$BasicPurchaseOrderNo") <> "" Then x.Add(E("INVOICEORDERLIST.LIST", E("BASICORDERDATE", ""), E("BASICPURCHASEORDERNO", v.F("$BasicPurchaseOrderNo"))))
            ' A ledger line that carries stock lines is written under them (ACCOUNTINGALLOCATIONS.LIST); its cost
            ' categories go with its first appearance, so that each allocation is written once.
            Dim withCosts As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Dim underStock As New Dictionary(Of String, Decimal)(StringComparer.OrdinalIgnoreCase)
            For Each i In v.Inv
                Dim l = Str(i("$LedgerName"))
                If l <> "" Then underStock(l) = If(underStock.ContainsKey(l), underStock(l), 0D) + Dec(i("$Amount"))
            Next
            For Each l In v.Ledger
                Dim name = Str(l("$LedgerName"))
                Dim amount = Dec(l("$Amount"))
                If underStock.ContainsKey(name) Then amount -= underStock(name)
                If amount = 0 AndAlso underStock.ContainsKey(name) Then Continue For
                x.Add(LedgerLine(listName, v, name, amount))
                withCosts.Add(name)
            Next
            Dim isOrder = v.F("base_").EndsWith(" Order")
            For Each i In v.Inv
                Dim item = Str(i("$StockItemName"))
                Dim unit = If(units.ContainsKey(item), units(item), "")
                ' An order line's billed quantity is what is left of it to invoice.
                Dim billed = If(isOrder, Math.Max(0D, Dec(i("$ActualQty")) - Dec(i("done_"))), Dec(i("$BilledQty")))
                Dim stk = E("ALLINVENTORYENTRIES.LIST", E("STOCKITEMNAME", item), E("ISDEEMEDPOSITIVE", Str(i("$IsDeemedPositive"))),
                    E("RATE", Dec(i("$Rate")).ToString("0.00", Inv) & If(unit <> "", "/" & unit, "")), E("AMOUNT", Num(Dec(i("$Amount")))),
                    E("ACTUALQTY", QtyText(Dec(i("$ActualQty")), unit)), E("BILLEDQTY", QtyText(billed, unit)),
                    E("BATCHALLOCATIONS.LIST", E("GODOWNNAME", Str(i("$GodownName"))), E("AMOUNT", Num(Dec(i("$Amount")))),
                        E("ACTUALQTY", QtyText(Dec(i("$ActualQty")), unit)), E("ORDERDUEDATE", Str(i("$OrderDueDate"))),
                        E("ORDERNO", If(isOrder, v.F("$Reference").IfEmpty(v.F("$VoucherNumber")), v.F("$BasicPurchaseOrderNo")))))
                Dim ledger = Str(i("$LedgerName"))
                If ledger <> "" Then
                    Dim acc = E("ACCOUNTINGALLOCATIONS.LIST", E("LEDGERNAME", ledger),
                        E("ISDEEMEDPOSITIVE", If(Dec(i("$Amount")) < 0, "Yes", "No")), E("AMOUNT", Num(Dec(i("$Amount")))))
                    If withCosts.Add(ledger) Then acc.Add(Categories(v, ledger, Dec(i("$Amount"))))
                    stk.Add(acc)
                End If
                x.Add(stk)
            Next
            If v.F("base_") = "Payroll" Then x.Add(Employees(v))
            Return x
        End Function

        ''' <summary>A payroll voucher's cost allocations by category and employee, each employee with its pay heads
        ''' (the voucher's ledgers, in line order).</summary>
        Private Function Employees(v As Vch) As List(Of XElement)
            Dim order = v.Ledger.Select(Function(l) Str(l("$LedgerName"))).ToList()
            Dim res As New List(Of XElement)
            For Each cat In v.Costs.GroupBy(Function(c) Str(c("$Category")))
                Dim ce = E("CATEGORYENTRY.LIST", E("CATEGORY", cat.Key))
                For Each emp In cat.GroupBy(Function(c) Str(c("$CostCentre")))
                    Dim ee = E("EMPLOYEEENTRIES.LIST", E("EMPLOYEENAME", emp.Key), E("AMOUNT", Num(emp.Sum(Function(c) Dec(c("$Amount"))))))
                    For Each p In emp.OrderBy(Function(c) order.IndexOf(Str(c("$LedgerName"))))
                        ee.Add(E("PAYHEADALLOCATIONS.LIST", E("PAYHEADNAME", Str(p("$LedgerName"))), E("AMOUNT", Num(Dec(p("$Amount"))))))
                    Next
                    ce.Add(ee)
                Next
                res.Add(ce)
            Next
            Return res
        End Function

        Private Function LedgerLine(listName As String, v As Vch, name As String, amount As Decimal) As XElement
            Dim line = E(listName, E("LEDGERNAME", name), E("ISDEEMEDPOSITIVE", If(amount < 0, "Yes", "No")),
                E("ISPARTYLEDGER", If(name = v.F("$PartyLedgerName"), "Yes", "No")), E("AMOUNT", Num(amount)))
            For Each b In v.Bills.Where(Function(x) Str(x("$LedgerName")) = name)
                line.Add(E("BILLALLOCATIONS.LIST", E("NAME", Str(b("$Name"))), E("BILLTYPE", Str(b("$BillType"))),
                    E("BILLCREDITPERIOD", Str(b("$CreditPeriod"))), E("AMOUNT", Num(Dec(b("$Amount"))))))
            Next
            line.Add(Categories(v, name, amount))
            If v.F("$InstrumentNumber") <> "" AndAlso {"Payment", "Receipt", "Contra"}.Contains(v.F("base_")) AndAlso name <> v.F("$PartyLedgerName") Then
                line.Add(E("BANKALLOCATIONS.LIST", E("DATE", Dt(CDate(v.Row("$Date")))), E("INSTRUMENTDATE", v.F("$InstrumentDate")),
                    E("TRANSACTIONTYPE", "Cheque"), E("INSTRUMENTNUMBER", v.F("$InstrumentNumber")), E("AMOUNT", Num(amount))))
            End If
            Return line
        End Function

        ''' <summary>The cost categories of a voucher's ledger, each with its cost centres.</summary>
        Private Function Categories(v As Vch, name As String, amount As Decimal) As List(Of XElement)
            Dim res As New List(Of XElement)
            For Each cat In v.Costs.Where(Function(x) Str(x("$LedgerName")) = name).GroupBy(Function(x) Str(x("$Category")))
                Dim c = E("CATEGORYALLOCATIONS.LIST", E("CATEGORY", cat.Key), E("ISDEEMEDPOSITIVE", If(amount < 0, "Yes", "No")))
                For Each cc In cat
                    c.Add(E("COSTCENTREALLOCATIONS.LIST", E("NAME", Str(cc("$CostCentre"))), E("AMOUNT", Num(Dec(cc("$Amount"))))))
                Next
                res.Add(c)
            Next
            Return res
        End Function

        Public Function Units(db As Db) As Dictionary(Of String, String)
            Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each r As DataRow In db.Query("SELECT `$Name`, `$BaseUnits` FROM tl_stockitem").Rows
                d(Str(r(0))) = Str(r(1))
            Next
            Return d
        End Function

        ''' <summary>The period condition shared by collections and voucher exports (vouchers in the books).</summary>
        Private Function PeriodCond(r As Req, args As List(Of Object)) As String
            args.Add(r.FromDate) : args.Add(r.ToDate)
            Return "v.`$Date` >= ? AND v.`$Date` <= ? AND " & Books.InBooks
        End Function

        ''' <summary>An inline collection: vouchers (of a ledger with CHILDOF) or the masters of its TYPE.</summary>
        Public Function Collection(r As Req, db As Db) As String
            Dim type = r.C("TYPE").ToUpperInvariant()
            If type = "" Then type = r.Id.ToUpperInvariant()
            If Not type.StartsWith("VOUCHER") Then Return Masters.Collection(r, db, type)
            Dim args As New List(Of Object)
            Dim cond = PeriodCond(r, args)
            Dim ledger = r.C("CHILDOF")
            If ledger <> "" Then
                cond &= " AND v.`$MasterID` IN (SELECT `$VoucherID` FROM tl_ledgerentry WHERE `$LedgerName` = ?)"
                args.Add(ledger)
            End If
            Dim filters = r.C("FILTERS").ToUpperInvariant()
            For Each kind In {"Sales", "Purchase", "Receipt", "Payment", "Contra", "Journal"}
                If filters.Contains("IS" & kind.ToUpperInvariant() & "VOUCHER") Then cond &= " AND t.`$Parent` = '" & kind & "'"
            Next
            Dim fetch = r.C("FETCH").ToUpperInvariant()
            Dim listName = If(Not fetch.Contains("ALLLEDGERENTRIES") AndAlso fetch.Contains("LEDGERENTRIES"), "LEDGERENTRIES.LIST", "ALLLEDGERENTRIES.LIST")
            Dim u = Units(db)
            Return Data(Load(db, cond, args.ToArray()).Select(Function(v) Xml(v, listName, u)), "COLLECTION")
        End Function

        ''' <summary>Export of one voucher kind (Sales Vouchers, Journal Vouchers ...) as TALLYMESSAGE/VOUCHER.</summary>
        Public Function Export(r As Req, db As Db, baseType As String) As String
            Dim args As New List(Of Object)
            Dim cond = PeriodCond(r, args) & " AND (t.`$Parent` = ? OR v.`$VoucherTypeName` = ?)"
            args.Add(baseType) : args.Add(r.V("VOUCHERTYPENAME").IfEmpty(baseType))
            Dim list = Load(db, cond, args.ToArray())
            If r.Flag("ExtractMode") Then
                ' Extract: each ledger of these vouchers with its debit and credit totals.
                Dim res As New List(Of XElement)
                For Each g In list.SelectMany(Function(v) v.Ledger).GroupBy(Function(x) Str(x("$LedgerName"))).OrderBy(Function(x) x.Key)
                    res.Add(E("DSPACCNAME", E("DSPDISPNAME", g.Key)))
                    res.Add(E("EXTRACTAMOUNT", E("EXTRACTDRAMT", Amt(g.Where(Function(x) Dec(x("$Amount")) < 0).Sum(Function(x) Dec(x("$Amount"))))),
                        E("EXTRACTCRAMT", Amt(g.Where(Function(x) Dec(x("$Amount")) > 0).Sum(Function(x) Dec(x("$Amount")))))))
                Next
                Return Flat(res)
            End If
            Dim u = Units(db)
            Return Data(list.Select(Function(v) E("TALLYMESSAGE", Xml(v, "ALLLEDGERENTRIES.LIST", u))))
        End Function

        ''' <summary>Columnar register (ColumnarDayBook) of one voucher kind ("Contra Vouchers" ...) or of one ledger's
        ''' vouchers ("Cash Ledger Vouchers"): a row per voucher, its party (for a ledger, the other side) and its
        ''' amount, Dr negative; with ExplodeFlag each ledger and stock line follows on its own row. Every row carries
        ''' every column once, as the add-in pairs the columns by position; COLREGWith* flags choose the filled ones.</summary>
        Public Function Columnar(r As Req, db As Db) As String
            Dim id = r.Id.Trim()
            Dim args As New List(Of Object)
            Dim cond = PeriodCond(r, args)
            Dim book As String = Nothing
            If id.EndsWith(" Ledger Vouchers", StringComparison.OrdinalIgnoreCase) Then
                book = id.Substring(0, id.Length - " Ledger Vouchers".Length)
                cond &= " AND v.`$MasterID` IN (SELECT `$VoucherID` FROM tl_ledgerentry WHERE `$LedgerName` = ?)"
                args.Add(book)
            ElseIf id.EndsWith(" Vouchers", StringComparison.OrdinalIgnoreCase) Then
                Dim kind = id.Substring(0, id.Length - " Vouchers".Length)
                cond &= " AND (t.`$Parent` = ? OR v.`$VoucherTypeName` = ?)"
                args.Add(kind) : args.Add(kind)
            Else
                Return Empty
            End If
            Dim u = Units(db)
            Dim show = Function(flag As String, value As String) If(r.Flag("COLREGWith" & flag), value, "")
            Dim res As New List(Of XElement)
            Dim row = Sub(d As String, particulars As String, v As Vch, qty As String, rate As String, value As String, gross As String)
                          Dim f = Function(flag As String, value_ As String) If(v Is Nothing, "", show(flag, value_))
                          res.Add(E("DBCFIXED", E("DBCDATE", d), E("DBCPARTY", particulars)))
                          res.Add(E("DBCPARTYADDRESS", f("PartyAddress", If(v Is Nothing, "", String.Join(", ", {"a1_", "a2_", "a3_"}.Select(Function(a) v.F(a)).Where(Function(a) a <> ""))))))
                          res.Add(E("DBCVCHTYPE", f("VchType", v?.F("$VoucherTypeName"))))
                          res.Add(E("DBCVCHNO", f("VchNo", v?.F("$VoucherNumber"))))
                          res.Add(E("DBCBOOKNAME", "")) : res.Add(E("DBCBOOKSLNO", ""))
                          res.Add(E("DBCVCHREF", f("VchRef", v?.F("$Reference"))))
                          res.Add(E("DBCSTNO", f("STNo", v?.F("gstin_"))))
                          res.Add(E("DBCSERVICETAXNO", "")) : res.Add(E("DBCEXCISEREGNO", ""))
                          res.Add(E("DBCPANNO", f("PANNo", v?.F("pan_"))))
                          res.Add(E("DBCCSTNO", ""))
                          res.Add(E("DBCNARR", f("Narr", v?.F("$Narration"))))
                          res.Add(E("DBCQTY", show("Qty", qty))) : res.Add(E("DBCALTUNITS", ""))
                          res.Add(E("DBCRATE", show("Rate", rate))) : res.Add(E("DBCAMOUNT", show("Amount", value)))
                          res.Add(E("DBCGROSSAMT", gross))
                      End Sub
            For Each v In Load(db, cond, args.ToArray())
                Dim amountOf = Function(name As String) v.Ledger.Where(Function(l) String.Equals(Str(l("$LedgerName")), name, StringComparison.OrdinalIgnoreCase)).Sum(Function(l) Dec(l("$Amount")))
                Dim particulars = v.F("$PartyLedgerName")
                Dim gross = If(v.Ledger.Any(Function(l) Str(l("$LedgerName")) = particulars), amountOf(particulars), v.Ledger.Where(Function(l) Dec(l("$Amount")) > 0).Sum(Function(l) Dec(l("$Amount"))))
                If book IsNot Nothing Then
                    ' A ledger's book shows the other side: its largest line against the ledger's own.
                    gross = amountOf(book)
                    Dim other = v.Ledger.Where(Function(l) Not String.Equals(Str(l("$LedgerName")), book, StringComparison.OrdinalIgnoreCase)).
                        OrderByDescending(Function(l) -Math.Sign(Dec(l("$Amount"))) = Math.Sign(gross)).ThenByDescending(Function(l) Math.Abs(Dec(l("$Amount")))).FirstOrDefault()
                    particulars = If(other Is Nothing, book, Str(other("$LedgerName")))
                End If
                row(DDate(CDate(v.Row("$Date"))), particulars, v, Qty(v.Inv.Sum(Function(i) Dec(i("$ActualQty")))), "", Amt(v.Inv.Sum(Function(i) Dec(i("$Amount")))), Num(gross))
                If Not r.Flag("ExplodeFlag") Then Continue For
                For Each l In v.Ledger
                    row("", Str(l("$LedgerName")), Nothing, "", "", "", Num(Dec(l("$Amount"))))
                Next
                For Each i In v.Inv
                    Dim item = Str(i("$StockItemName"))
                    row("", item, Nothing, QtyText(Dec(i("$ActualQty")), If(u.ContainsKey(item), u(item), "")).Trim(), Dec(i("$Rate")).ToString("0.00", Inv), Num(Dec(i("$Amount"))), "")
                Next
            Next
            Return Flat(res)
        End Function

        ''' <summary>Voucher Register: every voucher of the type VOUCHERTYPENAME names (orders included) in the period.</summary>
        Public Function Register(r As Req, db As Db) As String
            Dim vt = r.V("VOUCHERTYPENAME")
            Dim u = Units(db)
            Dim list = Load(db, "v.`$Date` >= ? AND v.`$Date` <= ? AND v.`$IsCancelled` <> 'Yes' AND (v.`$VoucherTypeName` = ? OR t.`$Parent` = ? OR ? = '')", r.FromDate, r.ToDate, vt, vt, vt)
            Return Data(list.Select(Function(v) E("TALLYMESSAGE", Xml(v, "ALLLEDGERENTRIES.LIST", u))))
        End Function

        ''' <summary>Sales Orders / Purchase Orders: each order line of the period with what is still pending (ordered less
        ''' invoiced against the order), in the Voucher Register's order (the add-in pairs the two by position).</summary>
        Public Function PendingOrders(r As Req, db As Db, base As String) As String
            Dim invoiceBase = If(base = "Sales Order", "Sales", "Purchase")
            Dim rows = db.Query("SELECT v.`$Date`, v.`$VoucherNumber`, v.`$PartyLedgerName`, i.`$StockItemName`, i.`$ActualQty`, i.`$Rate`, i.`$OrderDueDate`," &
                " (SELECT COALESCE(SUM(i2.`$ActualQty`), 0) FROM tl_inventoryentry i2 JOIN tl_voucher v2 ON v2.`$MasterID` = i2.`$VoucherID`" &
                "  JOIN tl_vouchertype t2 ON t2.`$Name` = v2.`$VoucherTypeName` WHERE t2.`$Parent` = ? AND v2.`$IsCancelled` <> 'Yes'" &
                "  AND v2.`$BasicPurchaseOrderNo` = " & OrderNo("v") & " AND v2.`$PartyLedgerName` = v.`$PartyLedgerName` AND i2.`$StockItemName` = i.`$StockItemName` AND v2.`$Date` <= ?) AS done_" &
                " FROM tl_voucher v JOIN tl_vouchertype t ON t.`$Name` = v.`$VoucherTypeName` JOIN tl_inventoryentry i ON i.`$VoucherID` = v.`$MasterID`" &
                " WHERE t.`$Parent` = ? AND v.`$IsCancelled` <> 'Yes' AND v.`$Date` >= ? AND v.`$Date` <= ? ORDER BY v.`$Date`, v.`$MasterID`, i.`$LineNo`", invoiceBase, r.ToDate, base, r.FromDate, r.ToDate)
            Dim u = Units(db)
            Dim res As New List(Of XElement)
            For Each x As DataRow In rows.Rows
                Dim pending = Math.Max(0D, Dec(x("$ActualQty")) - Dec(x("done_")))
                Dim item = Str(x("$StockItemName"))
                Dim due = If(IsDBNull(x("$OrderDueDate")), CDate(x("$Date")), CDate(x("$OrderDueDate")))
                res.Add(E("DORDATE", DDate(CDate(x("$Date")))))
                res.Add(E("DORNAME", Str(x("$PartyLedgerName"))))
                res.Add(E("DORITEM", item))
                res.Add(E("DORPNDGQTY", QtyText(pending, If(u.ContainsKey(item), u(item), "")).Trim()))
                res.Add(E("DORRATE", Dec(x("$Rate")).ToString("0.00", Inv)))
                res.Add(E("DORVALUE", Amt(pending * Dec(x("$Rate")))))
                res.Add(E("DORDUEON", DDate(due)))
                res.Add(E("ORDERDUEDAYS", If(pending = 0, "", Math.Max(0, (r.ToDate - due).Days).ToString(Inv))))
            Next
            Return Flat(res)
        End Function

        <Runtime.CompilerServices.Extension>
        Public Function IfEmpty(s As String, alt As String) As String
            Return If(s = "", alt, s)
        End Function

        ''' <summary>Ledger Vouchers: one line per voucher touching the ledger, with the other side's ledger.</summary>
        Public Function LedgerVouchers(r As Req, db As Db, Optional ledger As String = Nothing) As String
            If ledger Is Nothing Then ledger = r.V("LEDGERNAME")
            If ledger = "" Then Return Empty
            Dim narr = r.Flag("ExplodeNarrFlag")
            Dim res As New List(Of XElement)
            For Each v In Load(db, "v.`$Date` >= ? AND v.`$Date` <= ? AND " & Books.InBooks & " AND v.`$MasterID` IN (SELECT `$VoucherID` FROM tl_ledgerentry WHERE `$LedgerName` = ?)",
                               r.FromDate, r.ToDate, ledger)
                Dim mine = v.Ledger.Where(Function(l) String.Equals(Str(l("$LedgerName")), ledger, StringComparison.OrdinalIgnoreCase)).Sum(Function(l) Dec(l("$Amount")))
                Dim others = v.Ledger.Where(Function(l) Not String.Equals(Str(l("$LedgerName")), ledger, StringComparison.OrdinalIgnoreCase)).ToList()
                Dim opposite = others.Where(Function(l) Math.Sign(Dec(l("$Amount"))) = -Math.Sign(mine)).OrderByDescending(Function(l) Math.Abs(Dec(l("$Amount")))).FirstOrDefault()
                If opposite Is Nothing Then opposite = others.FirstOrDefault()
                res.Add(E("DSPVCHDATE", DDate(CDate(v.Row("$Date")))))
                res.Add(E("DSPVCHLEDACCOUNT", If(opposite Is Nothing, ledger, Str(opposite("$LedgerName")))))
                res.Add(E("DSPVCHTYPE", v.F("$VoucherTypeName")))
                res.Add(E("DSPEXPLVCHNUMBER", "(No. :" & v.F("$VoucherNumber") & ")"))
                res.Add(E("DSPVCHDRAMT", If(mine < 0, Amt(mine), "")))
                res.Add(E("DSPVCHCRAMT", If(mine > 0, Amt(mine), "")))
                If narr Then res.Add(E("VCHLEDNARREXPLOSION", v.F("$Narration")))
            Next
            ' Four-space indent: the add-in matches "</DSPVCHCRAMT>" + CR LF + four spaces + "<VCHLEDNARREXPLOSION>".
            Return Flat(res, "    ")
        End Function
    End Module
End Namespace
