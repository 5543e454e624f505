' Part of the XML/HTTP stand-in for the accounting program (see Server.vb): the export-data reports,
' dispatched on the report name and computed from the sample company's vouchers.
Imports System.Data
Imports System.Xml.Linq

Namespace XmlServer
    ''' <summary>
    ''' In this stub, export-data report requests are answered by trimming and upper-casing the
    ''' report name and dispatching it to a builder. Whenever the ColumnarDayBook flag is set, the
    ''' request goes to the columnar day book instead, whatever the name. Any name that is not
    ''' matched gets Empty. Each builder queries the sample tables, usually folds the amounts into
    ''' Acct lines through Books, and flattens the resulting XElement list into one string with
    ''' Flat.
    ''' </summary>
    Public Module Reports
        Public Function Answer(r As Req, db As Db) As String
            Dim id = r.Id.Trim().ToUpperInvariant()
            If r.Flag("ColumnarDayBook") Then Return Vouchers.Columnar(r, db)
            Select Case id
                Case "TRIAL BALANCE", "TRIALBALANCE" : Return TrialBalance(r, db)
                Case "NEGATIVE LEDGERS" : Return TrialBalance(r, db, "negative")
                Case "BANK GROUP SUMMARY" : Return TrialBalance(r, db, "bank")
                Case "GROUP SUMMARY" : Return TrialBalance(r, db, "group")
                Case "STOCK SUMMARY" : Return Stock.Summary(r, db)
                Case "NEGATIVESTOCK" : Return Stock.Summary(r, db, True)
                Case "STOCK VOUCHERS" : Return Stock.Vouchers(r, db)
                Case "ITEM DAILY" : Return Stock.Daily(r, db)
                Case "LEDGER VOUCHERS" : Return Vouchers.LedgerVouchers(r, db)
                Case "LIST OF ACCOUNTS" : Return Masters.ListOfAccounts(r, db)
                Case "LEDGER MONTHLY SUMMARY" : Return LedgerPeriods(r, db, True)
                Case "LEDGER DAILY" : Return LedgerPeriods(r, db, False)
                Case "BALANCE SHEET" : Return BalanceSheet(r, db)
                Case "PROFIT AND LOSS" : Return ProfitAndLoss(r, db)
                Case "OVERDUE RECEIVABLES", "BILLSRECEIVABLE", "BILLS RECEIVABLE" : Return Bills(r, db, True)
                Case "OVERDUE PAYABLES", "BILLSPAYABLE", "BILLS PAYABLE" : Return Bills(r, db, False)
                Case "STATISTICS" : Return Statistics(r, db)
                Case "VCHTYPE STATISTICS" : Return VchTypeStatistics(r, db)
                Case "USER STATISTICS" : Return UserStatistics(r, db)
                Case "COST CATEGORY SUMMARY" : Return CostCategorySummary(r, db)
                Case "VOUCHER REGISTER" : Return Vouchers.Register(r, db)
                Case "SALES ORDERS" : Return Vouchers.PendingOrders(r, db, "Sales Order")
                Case "PURCHASE ORDERS" : Return Vouchers.PendingOrders(r, db, "Purchase Order")
                Case "DAYBOOK", "DAY BOOK" : Return Vouchers.Register(r, db)
                Case "TNETSA ACCOUNTBALANCES" : Return Named.AccountBalances(r, db)
                Case "TNETSA PERIODICREGISTER" : Return Named.PeriodicRegister(r, db)
                Case "TNETSA CASHWITHDRAWDEPOSITSTOBANK" : Return Named.CashWithdrawDeposits(r, db)
                Case "RECEIPTS AND PAYMENTS" : Return Named.ReceiptsAndPayments(r, db)
                Case "LEDGER EMAIL VALIDATION" : Return Named.LedgerEmail(r, db)
                Case "MULTI LEDGER FOR GSTPARTY" : Return Named.PartyGstin(r, db)
                Case "COMPANY GST DETAILS" : Return Named.CompanyGst(r, db)
                Case "GST RATE SETUP" : Return Named.GstRates(r, db)
                Case "GST UQC SETUP" : Return Named.GstUnits(r, db)
                Case "GSTR1 TRGL" : Return Gst.Gstr1(r, db)
                Case "GSTR2 TRGL" : Return Gst.Gstr2(r, db)
                Case "GSTR3B TRGL" : Return Gst.Gstr3b(r, db)
                Case "TNETSA FIXEDASSETSREGISTER" : Return Named.FixedAssets(r, db)
                Case "TNETSA PENDING ADVANCES" : Return Named.PendingAdvances(r, db)
                Case "TNETSA RELATIVESIZEFACTOR" : Return Named.RelativeSize(r, db)
                Case "TNETSA REPEATEDVALUEVOUCHERS" : Return AuditReports.RepeatedValues(r, db)
                Case "TNETSA HOLIDAYVCHAUDIT", "TPRIVALIO HOLIDAYVCHAUDIT" : Return AuditReports.HolidayVouchers(r, db)
                Case "TNETSA TOPHIGHLOWTRANSACTIONS" : Return AuditReports.HighLow(r, db)
                Case "CYRIVEL INTERBANKVOUCHERS" : Return AuditReports.InterBank(r, db)
                Case "GSTEWAYBILL" : Return Gst.EWayBills(r, db)
                Case "RATIO ANALYSIS" : Return Summaries.RatioAnalysis(r, db)
                Case "GSTTRGLDOCSUMMARY DRILLDOWN" : Return Summaries.DocSummary(r, db)
                Case "GST HSNSAC SUMMARY" : Return Summaries.HsnSacSummary(r, db)
                Case "SALES VOUCHERS", "PURCHASE VOUCHERS", "JOURNAL VOUCHERS", "RECEIPT VOUCHERS", "PAYMENT VOUCHERS", "CONTRA VOUCHERS",
                     "DEBIT NOTE VOUCHERS", "CREDIT NOTE VOUCHERS"
                    Return Vouchers.Export(r, db, r.Id.Trim().Substring(0, r.Id.Trim().Length - " Vouchers".Length))
                Case Else : Return Empty
            End Select
        End Function

        ''' <summary>One account line: name block, the fields the request's TDL adds, and the amounts block.</summary>
        Public Function AccLine(r As Req, a As Acct, Optional totalDr As Decimal = 0, Optional totalCr As Decimal = 0) As IEnumerable(Of XElement)
            Dim res As New List(Of XElement)
            For Each lf In r.LineFields
                Dim v = ""
                If a.IsLedger AndAlso a.Row IsNot Nothing Then
                    If a.Row.Table.Columns.Contains(lf(1)) Then
                        v = Str(a.Row(lf(1)))
                    ElseIf lf(1).Equals("$_PrimaryGroup", StringComparison.OrdinalIgnoreCase) Then
                        v = Books.Reserved(a)
                    End If
                End If
                res.Add(E(lf(0), v))
            Next
            res.Add(E("DSPACCNAME", E("DSPDISPNAME", a.Name)))
            res.Add(E("DSPACCINFO",
                E("DSPOPAMT", E("DSPOPAMTA", Amt(a.Op))),
                E("DSPOPDRAMT", E("DSPOPDRAMTA", If(a.Op < 0, Amt(a.Op), ""))),
                E("DSPOPCRAMT", E("DSPOPCRAMTA", If(a.Op > 0, Amt(a.Op), ""))),
                E("DSPDRAMT", E("DSPDRAMTA", Amt(a.Dr)), E("DSPPERC", Perc(a.Dr, totalDr))),
                E("DSPCRAMT", E("DSPCRAMTA", Amt(a.Cr)), E("DSPPERC", Perc(a.Cr, totalCr))),
                E("DSPNETTAMT", E("DSPNETTAMTA", Amt(a.Dr + a.Cr))),
                E("DSPCLAMT", E("DSPCLAMTA", Amt(a.Cl))),
                E("DSPCLDRAMT", E("DSPCLDRAMTA", If(a.Cl < 0, Amt(a.Cl), ""))),
                E("DSPCLCRAMT", E("DSPCLCRAMTA", If(a.Cl > 0, Amt(a.Cl), "")))))
            Return res
        End Function

        ''' <summary>Share of the column total as a fraction (the add-in formats these cells 0.00%).</summary>
        Private Function Perc(v As Decimal, total As Decimal) As String
            If v = 0 OrElse total = 0 Then Return ""
            Return (v / total).ToString("0.0000", Inv)
        End Function

        ''' <summary>Trial Balance: primary groups (exploded on ExplodeFlag) or, with IsLedgerWise, every ledger;
        ''' also the negative-ledger, bank-group and group summaries built the same way.</summary>
        Public Function TrialBalance(r As Req, db As Db, Optional kind As String = "") As String
            Dim b As New Books(db, r.FromDate, r.ToDate)
            Dim ledgerWise = r.Flag("IsLedgerWise")
            Dim explode = r.Flag("ExplodeFlag") OrElse r.Flag("EXPLODEFLAG")
            Dim all = r.Flag("DSPShowAllAccounts")
            Dim onlyTrans = r.Filters.Any(Function(f) f.Contains("TBalDebits") OrElse f.Contains("TBalCredits"))
            Dim parents = r.Filters.Select(Function(f) Text.RegularExpressions.Regex.Match(f, "^\$Parent\s*=\s*[""']?(.*?)[""']?\s*$")).Where(Function(m) m.Success).Select(Function(m) m.Groups(1).Value).ToList()
            Dim lines As New List(Of Acct)
            Select Case kind
                Case "negative"
                    ' Ledgers whose closing balance runs against their group's nature.
                    lines = b.LedgersInOrder().Where(Function(l) (l.Cl > 0 AndAlso l.Primary.DeemedPositive) OrElse (l.Cl < 0 AndAlso Not l.Primary.DeemedPositive AndAlso l.Primary.IsLedger = False)).ToList()
                Case "bank"
                    For Each g In {"Bank Accounts", "Bank OD A/c"}
                        Dim a = b.Find(g)
                        If a IsNot Nothing Then Books.Walk(a, lines, ledgerWise, explode OrElse True)
                    Next
                    If Not ledgerWise Then lines = lines.Where(Function(x) x.IsLedger).ToList()
                Case "group"
                    Dim a = b.Find(r.V("GROUPNAME"))
                    If a IsNot Nothing Then
                        For Each c In a.Children : Books.Walk(c, lines, ledgerWise, explode) : Next
                    End If
                Case Else
                    If ledgerWise Then
                        lines = b.LedgersInOrder()
                        Dim sih = b.Find("Stock-in-Hand")
                        If sih IsNot Nothing AndAlso sih.Op <> 0 Then lines.Insert(Math.Max(0, lines.FindIndex(Function(l) l.Sort > sih.Sort)), sih)
                    Else
                        For Each a In b.Roots : Books.Walk(a, lines, False, explode) : Next
                    End If
            End Select
            If parents.Count > 0 Then lines = lines.Where(Function(a) parents.All(Function(p) String.Equals(a.Parent, p, StringComparison.OrdinalIgnoreCase))).ToList()
            lines = lines.Where(Function(a) (all AndAlso kind <> "negative") OrElse (If(onlyTrans, a.Dr <> 0 OrElse a.Cr <> 0, a.HasAmounts OrElse a.Cl <> 0))).ToList()
            Dim totDr = lines.Where(Function(a) a.IsLedger OrElse Not ledgerWise).Sum(Function(a) If(a.Up Is Nothing OrElse ledgerWise, a.Dr, 0D))
            Dim totCr = lines.Where(Function(a) a.IsLedger OrElse Not ledgerWise).Sum(Function(a) If(a.Up Is Nothing OrElse ledgerWise, a.Cr, 0D))
            Return Flat(lines.SelectMany(Function(a) AccLine(r, a, totDr, totCr)))
        End Function

        ''' <summary>Ledger Monthly Summary / Ledger Daily: the ledger's debit, credit, nett and closing by month or by day.</summary>
        Public Function LedgerPeriods(r As Req, db As Db, monthly As Boolean) As String
            Dim b As New Books(db, r.FromDate, r.ToDate)
            Dim l = b.Find(r.V("LEDGERNAME"))
            If l Is Nothing Then Return Empty
            Dim names = New List(Of Acct)
            Books.Walk(l, names, True)
            Dim nameList = names.Select(Function(x) x.Name).ToList()
            If nameList.Count = 0 Then Return Empty
            Dim marks = String.Join(",", nameList.Select(Function(x) "?"))
            Dim args As New List(Of Object) From {r.FromDate, r.ToDate}
            args.AddRange(nameList)
            Dim rows = db.Query("SELECT v.`$Date` AS d, SUM(CASE WHEN e.`$Amount` < 0 THEN e.`$Amount` ELSE 0 END) AS dr, SUM(CASE WHEN e.`$Amount` > 0 THEN e.`$Amount` ELSE 0 END) AS cr" &
                " FROM tl_ledgerentry e JOIN tl_voucher v ON v.`$MasterID` = e.`$VoucherID` WHERE v.`$Date` >= ? AND v.`$Date` <= ? AND " & Books.InBooks &
                " AND e.`$LedgerName` IN (" & marks & ") GROUP BY v.`$Date` ORDER BY v.`$Date`", args.ToArray()).Rows.Cast(Of DataRow)().ToList()
            Dim bal = l.Op
            Dim res As New List(Of XElement)
            Dim emit = Sub(label As String, dr As Decimal, cr As Decimal)
                           bal += dr + cr
                           res.Add(E("DSPPERIOD", label))
                           res.Add(E("DSPACCINFO", E("DSPDRAMT", E("DSPDRAMTA", Amt(dr))), E("DSPCRAMT", E("DSPCRAMTA", Amt(cr))),
                               E("DSPNETTAMT", E("DSPNETTAMTA", Amt(dr + cr))), E("DSPCLAMT", E("DSPCLAMTA", Amt(bal)))))
                       End Sub
            If monthly Then
                Dim m = New Date(r.FromDate.Year, r.FromDate.Month, 1)
                Do While m <= r.ToDate
                    Dim mm = m
                    Dim inMonth = rows.Where(Function(x) CDate(x("d")).Year = mm.Year AndAlso CDate(x("d")).Month = mm.Month).ToList()
                    emit(mm.ToString("MMMM", Inv), inMonth.Sum(Function(x) Dec(x("dr"))), inMonth.Sum(Function(x) Dec(x("cr"))))
                    m = m.AddMonths(1)
                Loop
            Else
                For Each x In rows
                    emit(DDate(CDate(x("d"))), Dec(x("dr")), Dec(x("cr")))
                Next
            End If
            Return Flat(res)
        End Function

        ''' <summary>Balance Sheet: capital and liabilities, then assets (closing stock in Stock-in-Hand), and the P&amp;L balance.</summary>
        Public Function BalanceSheet(r As Req, db As Db) As String
            Dim b As New Books(db, r.FromDate, r.ToDate)
            Dim explode = r.Flag("EXPLODEFLAG")
            Dim res As New List(Of XElement)
            Dim line = Sub(name As String, main As String, subAmt As String)
                           res.Add(E("BSNAME", E("DSPACCNAME", E("DSPDISPNAME", name))))
                           res.Add(E("BSAMT", E("BSSUBAMT", subAmt), E("BSMAINAMT", main)))
                       End Sub
            Dim sih = b.Find("Stock-in-Hand")
            If sih IsNot Nothing Then
                Dim a = sih
                Do While a IsNot Nothing
                    a.Op += b.StockCl - b.StockOp : a = a.Up
                Loop
            End If
            Dim revenue = b.Roots.Where(Function(a) Not a.IsLedger AndAlso a.IsRevenue).Sum(Function(a) a.Cl)
            Dim profit = revenue - b.StockCl + b.StockOp
            Dim sides = {b.Roots.Where(Function(a) Not a.IsLedger AndAlso Not a.IsRevenue AndAlso Not a.DeemedPositive),
                         b.Roots.Where(Function(a) Not a.IsLedger AndAlso Not a.IsRevenue AndAlso a.DeemedPositive)}
            For i = 0 To 1
                For Each g In sides(i).Where(Function(a) a.Cl <> 0)
                    line(g.Name, Amt(g.Cl), "")
                    If explode Then
                        For Each c In g.Children.Where(Function(a) a.Cl <> 0)
                            line(c.Name, "", Amt(c.Cl))
                        Next
                    End If
                Next
                If i = 0 Then
                    Dim pl = b.Roots.Where(Function(a) a.IsLedger).Sum(Function(a) a.Cl) + profit
                    line("Profit & Loss A/c", Amt(pl), "")
                    If explode Then
                        line("Opening Balance", "", Amt(pl - profit))
                        line("Current Period", "", Amt(profit))
                    End If
                End If
            Next
            Return Flat(res)
        End Function

        ''' <summary>Profit and Loss: opening stock, trading and other revenue groups, closing stock, nett result.</summary>
        Public Function ProfitAndLoss(r As Req, db As Db) As String
            Dim b As New Books(db, r.FromDate, r.ToDate)
            Dim explode = r.Flag("EXPLODEFLAG")
            Dim res As New List(Of XElement)
            Dim line = Sub(name As String, main As String, subAmt As String)
                           res.Add(E("DSPACCNAME", E("DSPDISPNAME", name)))
                           res.Add(E("PLAMT", E("PLSUBAMT", subAmt), E("BSMAINAMT", main)))
                       End Sub
            line("Opening Stock", Amt(b.StockOp), "")
            Dim revenue = b.Roots.Where(Function(a) Not a.IsLedger AndAlso a.IsRevenue).ToList()
            For Each gp In {True, False}
                For Each g In revenue.Where(Function(a) a.AffectsGP = gp AndAlso a.Cl <> 0)
                    line(g.Name, Amt(g.Cl), "")
                    If explode Then
                        For Each c In g.Children.Where(Function(a) a.Cl <> 0)
                            line(c.Name, "", Amt(c.Cl))
                        Next
                    End If
                Next
                If gp Then line("Closing Stock", Amt(-b.StockCl), "")
            Next
            Dim profit = revenue.Sum(Function(a) a.Cl) - b.StockCl + b.StockOp
            line(If(profit >= 0, "Nett Profit", "Nett Loss"), Amt(-profit), "")
            Return Flat(res)
        End Function

        ''' <summary>Bills outstanding (opening bills and bill allocations) of bill-wise ledgers, receivable (Dr) or payable (Cr).</summary>
        Public Function Bills(r As Req, db As Db, receivable As Boolean) As String
            Dim rows = db.Query("SELECT b.lg, b.bill, MIN(b.d) AS d, MAX(b.cp) AS cp, SUM(CASE WHEN b.d < ? THEN b.amt ELSE 0 END) AS op, SUM(b.amt) AS cl FROM (" &
                " SELECT `$LedgerName` AS lg, `$Name` AS bill, `$Date` AS d, `$CreditPeriod` AS cp, `$Amount` AS amt FROM tl_openingbill" &
                " UNION ALL SELECT x.`$LedgerName`, x.`$Name`, v.`$Date`, x.`$CreditPeriod`, x.`$Amount` FROM tl_billentry x JOIN tl_voucher v ON v.`$MasterID` = x.`$VoucherID`" &
                " WHERE v.`$Date` <= ? AND " & Books.InBooks & ") b GROUP BY b.lg, b.bill HAVING SUM(b.amt) " & If(receivable, "< 0", "> 0") & " ORDER BY MIN(b.d), b.lg, b.bill",
                r.FromDate, r.ToDate)
            Dim res As New List(Of XElement)
            For Each x As DataRow In rows.Rows
                Dim d = CDate(x("d"))
                Dim due = d.AddDays(CDbl(Dec(x("cp"))))
                Dim over = (r.ToDate - due).Days
                res.Add(E("BILLFIXED", E("BILLDATE", DDate(d)), E("BILLREF", Str(x("bill"))), E("BILLPARTY", Str(x("lg")))))
                res.Add(E("BILLOP", Amt(Dec(x("op")))))
                res.Add(E("BILLCL", Amt(Dec(x("cl")))))
                res.Add(E("BILLDUE", DDate(due)))
                res.Add(E("BILLOVERDUE", If(over > 0, over.ToString(Inv), "")))
            Next
            Return Flat(res)
        End Function

        ''' <summary>Statistics: vouchers of each type in the period (direct, cancelled), then master counts.</summary>
        Public Function Statistics(r As Req, db As Db) As String
            Dim res As New List(Of XElement)
            For Each x As DataRow In db.Query("SELECT t.`$Name`, SUM(CASE WHEN v.`$IsCancelled` <> 'Yes' THEN 1 ELSE 0 END) AS n, SUM(CASE WHEN v.`$IsCancelled` = 'Yes' THEN 1 ELSE 0 END) AS c" &
                    " FROM tl_vouchertype t LEFT JOIN tl_voucher v ON v.`$VoucherTypeName` = t.`$Name` AND v.`$Date` >= ? AND v.`$Date` <= ? GROUP BY t.`$Name` ORDER BY t.`$Name`", r.FromDate, r.ToDate).Rows
                res.Add(E("STATNAME", Str(x(0))))
                res.Add(E("STATVALUE", E("STATDIRECT", Str(x("n"))), E("STATCANCELLED", Str(x("c")))))
            Next
            For Each m In {"Groups|tl_group", "Ledgers|tl_ledger", "Voucher Types|tl_vouchertype", "Cost Categories|tl_costcategory", "Cost Centres|tl_costcentre",
                           "Stock Groups|tl_stockgroup", "Stock Categories|tl_stockcategory", "Stock Items|tl_stockitem", "Units|tl_unit", "Godowns|tl_godown"}
                Dim p = m.Split("|"c)
                res.Add(E("STATNAME", p(0)))
                res.Add(E("STATVALUE", E("STATDIRECT", Str(db.Scalar("SELECT COUNT(*) FROM " & p(1)))), E("STATCANCELLED", "")))
            Next
            Return Flat(res)
        End Function

        ''' <summary>VchType Statistics: the voucher types used in the period with their counts.</summary>
        Public Function VchTypeStatistics(r As Req, db As Db) As String
            Dim res As New List(Of XElement)
            For Each x As DataRow In db.Query("SELECT v.`$VoucherTypeName`, COUNT(*) FROM tl_voucher v WHERE v.`$Date` >= ? AND v.`$Date` <= ? GROUP BY v.`$VoucherTypeName` ORDER BY v.`$VoucherTypeName`", r.FromDate, r.ToDate).Rows
                res.Add(E("AUDITSTATNAME", Str(x(0))))
                res.Add(E("AUDITSTATVALUE", Str(x(1))))
            Next
            Return Flat(res)
        End Function

        ''' <summary>User Statistics: per user who entered vouchers, how many were entered, altered and cancelled.</summary>
        Public Function UserStatistics(r As Req, db As Db) As String
            Dim res As New List(Of XElement)
            For Each x As DataRow In db.Query("SELECT v.`$EnteredBy`, COUNT(*) AS n, SUM(CASE WHEN v.`$AlterID` > v.`$MasterID` THEN 1 ELSE 0 END) AS a, SUM(CASE WHEN v.`$IsCancelled` = 'Yes' THEN 1 ELSE 0 END) AS c" &
                    " FROM tl_voucher v WHERE v.`$Date` >= ? AND v.`$Date` <= ? AND v.`$EnteredBy` <> '' GROUP BY v.`$EnteredBy` ORDER BY v.`$EnteredBy`", r.FromDate, r.ToDate).Rows
                res.Add(E("AUDITUSERLIST", E("AUDITUSERLISTNAME", Str(x(0))), E("AUDITUSERTYPE", If(Str(x(0)).Equals("admin", StringComparison.OrdinalIgnoreCase), "Owner", "Data Entry"))))
                res.Add(E("AUDITUSERENTEREDBY", Str(x("n"))))
                res.Add(E("AUDITUSERALTEREDBY", Str(x("a"))))
                res.Add(E("AUDITUSERCANCELLEDBY", Str(x("c"))))
                res.Add(E("AUDITUSERDELETEDBY", "0"))
            Next
            Return Flat(res)
        End Function

        ''' <summary>Cost Category Summary: each category and its cost centres with the allocations' debit, credit and closing.</summary>
        Public Function CostCategorySummary(r As Req, db As Db) As String
            Dim rows = db.Query("SELECT c.`$Category` AS cat, c.`$Name` AS cc," &
                " COALESCE(SUM(CASE WHEN v.`$Date` < ? THEN x.`$Amount` END), 0) AS op," &
                " COALESCE(SUM(CASE WHEN v.`$Date` >= ? AND v.`$Date` <= ? AND x.`$Amount` < 0 THEN x.`$Amount` END), 0) AS dr," &
                " COALESCE(SUM(CASE WHEN v.`$Date` >= ? AND v.`$Date` <= ? AND x.`$Amount` > 0 THEN x.`$Amount` END), 0) AS cr" &
                " FROM tl_costcentre c LEFT JOIN (tl_costentry x JOIN tl_voucher v ON v.`$MasterID` = x.`$VoucherID` AND " & Books.InBooks & ")" &
                " ON x.`$CostCentre` = c.`$Name` AND x.`$Category` = c.`$Category` GROUP BY c.`$Category`, c.`$Name` ORDER BY c.`$Category`, c.`$Name`",
                r.FromDate, r.FromDate, r.ToDate, r.FromDate, r.ToDate).Rows.Cast(Of DataRow)().ToList()
            Dim lines As New List(Of Acct)
            For Each cat In rows.GroupBy(Function(x) Str(x("cat")))
                Dim c As New Acct With {.Name = cat.Key}
                Dim centres = cat.Select(Function(x) New Acct With {.Name = Str(x("cc")), .IsLedger = True, .Op = Dec(x("op")), .Dr = Dec(x("dr")), .Cr = Dec(x("cr"))}).Where(Function(a) a.HasAmounts OrElse r.Flag("DSPShowAllAccounts")).ToList()
                If centres.Count = 0 Then Continue For
                For Each a In centres : c.Op += a.Op : c.Dr += a.Dr : c.Cr += a.Cr : Next
                lines.Add(c) : lines.AddRange(centres)
            Next
            Return Flat(lines.SelectMany(Function(a) AccLine(r, a)))
        End Function
    End Module
End Namespace
