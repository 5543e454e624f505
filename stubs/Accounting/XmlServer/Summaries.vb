' Part of the XML/HTTP stand-in for the accounting program (see Server.vb): the ratio analysis and the
' GST document and HSN/SAC summaries the add-in asks for, computed from the sample company's books.
Imports System.Data
Imports System.Xml
Imports System.Xml.Linq

Namespace XmlServer
    Public Module Summaries
        ''' <summary>Ratio Analysis: RATIONAME then one RATIOVALUE per period (the request's REPEATSETs, else its own period).</summary>
        Public Function RatioAnalysis(r As Req, db As Db) As String
            Dim periods As New List(Of Tuple(Of Date, Date))
            For Each s As XmlElement In r.Doc.SelectNodes("//REPEATVARIABLES/REPEATSET")
                periods.Add(Tuple.Create(Req.ParseDate(Req.T(s, "SVFROMDATE"), r.FromDate), Req.ParseDate(Req.T(s, "SVTODATE"), r.ToDate)))
            Next
            If periods.Count = 0 Then periods.Add(Tuple.Create(r.FromDate, r.ToDate))
            Dim cols = periods.Select(Function(p) Ratios(New Books(db, p.Item1, p.Item2))).ToList()
            Dim res As New List(Of XElement)
            For i = 0 To cols(0).Count - 1
                res.Add(E("RATIONAME", cols(0)(i).Key))
                For Each c In cols
                    res.Add(E("RATIOVALUE", c(i).Value))
                Next
            Next
            Return Flat(res)
        End Function

        ''' <summary>Balances as at the period's end (closing stock in Stock-in-Hand), then ratios of them.</summary>
        Private Function Ratios(b As Books) As List(Of KeyValuePair(Of String, String))
            Dim sih = b.Find("Stock-in-Hand")
            Dim cl = Function(name As String) As Decimal
                         Dim a = b.Find(name)
                         If a Is Nothing Then Return 0D
                         Dim v = a.Cl
                         Dim s = sih
                         Do While s IsNot Nothing
                             If s Is a Then v += b.StockCl - b.StockOp
                             s = s.Up
                         Loop
                         Return v
                     End Function
            Dim revenue = b.Roots.Where(Function(a) Not a.IsLedger AndAlso a.IsRevenue).ToList()
            Dim stockAdj = -b.StockCl + b.StockOp
            Dim gp = revenue.Where(Function(a) a.AffectsGP).Sum(Function(a) a.Cl) + stockAdj
            Dim np = revenue.Sum(Function(a) a.Cl) + stockAdj
            Dim equity = cl("Capital Account") + b.Roots.Where(Function(a) a.IsLedger).Sum(Function(a) a.Cl) + np
            Dim ca = cl("Current Assets"), cLiab = cl("Current Liabilities"), sales = cl("Sales Accounts")
            Dim res As New List(Of KeyValuePair(Of String, String))
            Dim add = Sub(n As String, v As String) res.Add(New KeyValuePair(Of String, String)(n, v))
            add("Working Capital", DrCr(ca + cLiab))
            For Each g In {"Cash-in-Hand", "Bank Accounts", "Bank OD A/c", "Sundry Debtors", "Sundry Creditors", "Sales Accounts", "Purchase Accounts", "Stock-in-Hand"}
                add(g, DrCr(cl(g)))
            Next
            add(If(np >= 0, "Nett Profit", "Nett Loss"), DrCr(np))
            add("Current Ratio", Ratio(-ca, cLiab))
            add("Quick Ratio", Ratio(-(ca - b.StockCl), cLiab))
            add("Debt/Equity Ratio", Ratio(cl("Loans (Liability)"), equity))
            add("Gross Profit %", Pct(gp, sales))
            add("Nett Profit %", Pct(np, sales))
            Return res
        End Function

        Private Function DrCr(v As Decimal) As String
            Return Math.Abs(v).ToString("0.00", Inv) & If(v < 0, " Dr", If(v > 0, " Cr", ""))
        End Function

        Private Function Ratio(a As Decimal, b As Decimal) As String
            Return If(b = 0, 0D, a / b).ToString("0.00", Inv) & " : 1"
        End Function

        Private Function Pct(a As Decimal, b As Decimal) As String
            Return If(b = 0, 0D, a / b * 100).ToString("0.00", Inv) & " %"
        End Function

        ''' <summary>SQL condition: the voucher is of one of the given base types (values as parameters).</summary>
        Private Function OfBase(n As Integer) As String
            Return "v.`$VoucherTypeName` IN (SELECT `$Name` FROM tl_vouchertype WHERE `$Parent` IN (" & String.Join(",", Enumerable.Repeat("?", n)) & "))"
        End Function

        ''' <summary>GSTTrglDocSummary DrillDown: per nature of document, the number range, count, cancelled and total.</summary>
        Public Function DocSummary(r As Req, db As Db) As String
            Dim natures = {"Sales|Invoices for outward supply", "Debit Note|Debit Note", "Credit Note|Credit Note"}
            Dim res As New List(Of XElement)
            For Each n In natures
                Dim p = n.Split("|"c)
                Dim rows = db.Query("SELECT v.`$VoucherNumber`, v.`$IsCancelled` FROM tl_voucher v WHERE v.`$Date` >= ? AND v.`$Date` <= ? AND v.`$IsOptional` <> 'Yes' AND " & OfBase(1),
                    r.FromDate, r.ToDate, p(0)).Rows.Cast(Of DataRow)().ToList()
                If rows.Count = 0 Then Continue For
                Dim nums = rows.Select(Function(x) Str(x(0))).OrderBy(Function(x) x.Length).ThenBy(Function(x) x, StringComparer.Ordinal).ToList()
                Dim cancelled = rows.Where(Function(x) Str(x(1)) = "Yes").Count()
                res.Add(E("GSTTRGLVCHPARTICULARS", p(1)))
                res.Add(E("GSTSRNOFROM", nums.First()))
                res.Add(E("GSTSRNOTO", nums.Last()))
                res.Add(E("GSTTOTALNUMBER", (rows.Count - cancelled).ToString(Inv)))
                res.Add(E("GSTCANCELEDNUMBER", cancelled.ToString(Inv)))
                res.Add(E("GSTNATUREOFDOCNUMBER", rows.Count.ToString(Inv)))
            Next
            Return Flat(res)
        End Function

        ''' <summary>GST HSNSAC Summary: inward supplies (purchases less debit notes) by HSN/SAC and unit, with the
        ''' voucher's taxes shared over its stock lines by value.</summary>
        Public Function HsnSacSummary(r As Req, db As Db) As String
            Dim cond = "v.`$Date` >= ? AND v.`$Date` <= ? AND " & Books.InBooks & " AND " & OfBase(2)
            Dim args As Object() = {r.FromDate, r.ToDate, "Purchase", "Debit Note"}
            Dim lines = db.Query("SELECT i.`$VoucherID` AS vid, s.`$HSNCode` AS hsn, s.`$HSNDescription` AS descr, s.`$GSTTypeofSupply` AS typ, s.`$BaseUnits` AS uqc," &
                " i.`$BilledQty` AS qty, i.`$Amount` AS amt FROM tl_inventoryentry i JOIN tl_voucher v ON v.`$MasterID` = i.`$VoucherID`" &
                " JOIN tl_stockitem s ON s.`$Name` = i.`$StockItemName` WHERE " & cond, args).Rows.Cast(Of DataRow)().ToList()
            Dim taxes = db.Query("SELECT e.`$VoucherID` AS vid, l.`$GSTDutyHead` AS head, SUM(e.`$Amount`) AS amt FROM tl_ledgerentry e JOIN tl_voucher v ON v.`$MasterID` = e.`$VoucherID`" &
                " JOIN tl_ledger l ON l.`$Name` = e.`$LedgerName` WHERE l.`$GSTDutyHead` <> '' AND " & cond & " GROUP BY e.`$VoucherID`, l.`$GSTDutyHead`", args).Rows.Cast(Of DataRow)().ToList()
            Dim vchValue = lines.GroupBy(Function(x) CInt(x("vid"))).ToDictionary(Function(g) g.Key, Function(g) g.Sum(Function(x) Math.Abs(Dec(x("amt")))))
            Dim tax = Function(x As DataRow, head As String) As Decimal
                          Dim total = vchValue(CInt(x("vid")))
                          If total = 0 Then Return 0D
                          Dim t = taxes.Where(Function(y) CInt(y("vid")) = CInt(x("vid")) AndAlso Str(y("head")) = head).Sum(Function(y) -Dec(y("amt")))
                          Return Math.Round(t * Math.Abs(Dec(x("amt"))) / total, 2)
                      End Function
            Dim heads = {"Integrated Tax", "Central Tax", "State Tax", "Cess"}
            Dim res As New List(Of XElement)
            For Each g In lines.GroupBy(Function(x) Str(x("hsn")) & "|" & Str(x("uqc"))).OrderBy(Function(x) x.Key, StringComparer.Ordinal)
                Dim f = g.First()
                Dim value = g.Sum(Function(x) -Dec(x("amt")))
                Dim t = heads.Select(Function(h) g.Sum(Function(x) tax(x, h))).ToArray()
                res.Add(E("GSTTRGLHSNSAC", Str(f("hsn"))))
                res.Add(E("GSTTRGLVCHPARTICULARS", Str(f("descr"))))
                res.Add(E("GSTTRGLTYPEOFSUPPLY", Str(f("typ"))))
                res.Add(E("GSTTRGLBASEUOM", Str(f("uqc"))))
                res.Add(E("GSTTRGLQUANTITY", Qty(g.Sum(Function(x) Math.Sign(-Dec(x("amt"))) * Dec(x("qty"))))))
                res.Add(E("GSTTRGLVCHTOTALINVAMT", Num(value + t.Sum())))
                res.Add(E("GSTTRGLVCHASSESSABLEVALUE", Num(value)))
                res.Add(E("GSTTRGLVCHIGSTAMT", Num(t(0))))
                res.Add(E("GSTTRGLVCHCGSTAMT", Num(t(1))))
                res.Add(E("GSTTRGLVCHSGSTAMT", Num(t(2))))
                res.Add(E("GSTTRGLVCHCESSAMT", Num(t(3))))
                res.Add(E("GSTTRGLVCHTOTALTAXAMT", Num(t.Sum())))
            Next
            Return Flat(res)
        End Function
    End Module
End Namespace
