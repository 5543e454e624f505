' Part of the XML/HTTP stand-in for the accounting program (see Server.vb): reports named by the
' add-in's own report definitions (account balances, periodic register, cash deposits and withdrawals,
' receipts and payments, party contacts and GSTINs, company GST details), computed from the same data.
Imports System.Data
Imports System.Xml.Linq

Namespace XmlServer
    ''' <summary>
    ''' Each report is computed directly from the tables and returned as a flat run of elements
    ''' through Flat. Most reports take each ledger's opening, debit, credit and closing from Books,
    ''' and the entries in the period from Vouchers.Load.
    ''' </summary>
    Public Module Named
        ''' <summary>Every ledger with its top group, opening, debit, credit and closing.</summary>
        Public Function AccountBalances(r As Req, db As Db) As String
            Dim b As New Books(db, r.FromDate, r.ToDate)
            Dim res As New List(Of XElement)
            For Each l In b.LedgersInOrder().Where(Function(a) a.HasAmounts)
                res.Add(E("TNETSAACCNAME", E("TNETSADISPNAME", l.Name)))
                res.Add(E("SIMPLEFIELD", l.Primary.Name))
                res.Add(E("TNETSABAL", E("TNETSAOPBAL", Amt(l.Op)), E("TNETSANETT", E("TNETSADEBIT", Amt(l.Dr)), E("TNETSACREDIT", Amt(l.Cr))), E("TNETSACLBAL", Amt(l.Cl))))
            Next
            Return Flat(res)
        End Function

        ''' <summary>Each ledger's closing this period against the same period a year earlier, with the variance.</summary>
        Public Function PeriodicRegister(r As Req, db As Db) As String
            Dim cur As New Books(db, r.FromDate, r.ToDate)
            Dim prev As New Books(db, r.FromDate.AddYears(-1), r.ToDate.AddYears(-1))
            Dim res As New List(Of XElement)
            For Each l In cur.LedgersInOrder()
                Dim p = prev.Find(l.Name)
                Dim pc = If(p Is Nothing, 0D, p.Cl)
                If l.Cl = 0 AndAlso pc = 0 Then Continue For
                Dim v = l.Cl - pc
                res.Add(E("TNETSAACCNAME", E("TNETSADISPNAME", l.Name)))
                res.Add(E("TNETSATBCURRYRBAL", E("TNETSATBCURRYRCLBAL", E("TNETSATBCURRYRCLDRBAL", If(l.Cl < 0, Amt(l.Cl), "")), E("TNETSATBCURRYRCLCRBAL", If(l.Cl > 0, Amt(l.Cl), "")))))
                res.Add(E("TNETSATBPREVYRBAL", E("TNETSATBPREVYRCLBAL", E("TNETSATBPREVYRCLDRBAL", If(pc < 0, Amt(pc), "")), E("TNETSATBPREVYRCLCRBAL", If(pc > 0, Amt(pc), "")))))
                Dim perc = If(pc = 0, "", (v / Math.Abs(pc) * 100).ToString("0.00", Inv))
                res.Add(E("TNETSATBVARIANCE", E("TNETSATBVARIANCEAMT", Amt(v)), E("TNETSATBVARIANCEPERC", E("TNETSATBVARIANCEPERCANTAGE", perc))))
            Next
            Return Flat(res)
        End Function

        Friend Function CashBank(b As Books, reserved As String()) As List(Of Acct)
            Return b.LedgersInOrder().Where(Function(l) reserved.Contains(Books.Reserved(l))).ToList()
        End Function

        ''' <summary>Contra entries between cash and bank: cash withdrawn from and cash deposited into each bank.</summary>
        Public Function CashWithdrawDeposits(r As Req, db As Db) As String
            Dim b As New Books(db, r.FromDate, r.ToDate)
            Dim cash = CashBank(b, {"Cash-in-Hand"}).Select(Function(l) l.Name).ToList()
            Dim banks = CashBank(b, {"Bank Accounts", "Bank OD A/c"}).Select(Function(l) l.Name).ToList()
            Dim res As New List(Of XElement)
            Dim vs = Vouchers.Load(db, "v.`$Date` >= ? AND v.`$Date` <= ? AND " & Books.InBooks, r.FromDate, r.ToDate)
            For Each bank In banks
                For Each withdraw In {True, False}
                    Dim w = withdraw, bk = bank
                    Dim hits = vs.Where(Function(v) v.Ledger.Any(Function(x) Str(x("$LedgerName")) = bk AndAlso (Dec(x("$Amount")) > 0) = w) AndAlso
                                                    v.Ledger.Any(Function(x) cash.Contains(Str(x("$LedgerName"))) AndAlso (Dec(x("$Amount")) < 0) = w)).ToList()
                    If hits.Count = 0 Then Continue For
                    Dim total = hits.Sum(Function(v) v.Ledger.Where(Function(x) Str(x("$LedgerName")) = bk).Sum(Function(x) Math.Abs(Dec(x("$Amount")))))
                    res.Add(E("TNETSACDBAUDITPARTICULARS", If(w, "Cash withdrawn from ", "Cash deposited into ") & bank))
                    res.Add(E("TNETSACDBAUDITTOTALAMT", Num(total)))
                    res.Add(E("TNETSACDBAUDITTOTALVCH", hits.Count.ToString(Inv)))
                Next
            Next
            Return Flat(res)
        End Function

        ''' <summary>Receipts and Payments: cash and bank opening, receipts and payments by group (by ledger
        ''' with IsLedgerWise), closing.</summary>
        Public Function ReceiptsAndPayments(r As Req, db As Db) As String
            Dim b As New Books(db, r.FromDate, r.ToDate)
            Dim ledgerWise = r.Flag("IsLedgerWise")
            Dim cb = CashBank(b, {"Cash-in-Hand", "Bank Accounts", "Bank OD A/c"})
            Dim names = cb.Select(Function(l) l.Name).ToList()
            Dim receipts As New Dictionary(Of String, Decimal), payments As New Dictionary(Of String, Decimal)
            For Each v In Vouchers.Load(db, "v.`$Date` >= ? AND v.`$Date` <= ? AND " & Books.InBooks, r.FromDate, r.ToDate)
                If Not v.Ledger.Any(Function(x) names.Contains(Str(x("$LedgerName")))) Then Continue For
                For Each x In v.Ledger.Where(Function(y) Not names.Contains(Str(y("$LedgerName"))))
                    Dim l = b.Find(Str(x("$LedgerName")))
                    Dim g = If(l Is Nothing OrElse ledgerWise, Str(x("$LedgerName")), l.Primary.Name)
                    Dim target = If(Dec(x("$Amount")) > 0, receipts, payments)
                    target(g) = If(target.ContainsKey(g), target(g), 0D) + Dec(x("$Amount"))
                Next
            Next
            Dim res As New List(Of XElement)
            Dim line = Sub(name As String, main As String, subAmt As String)
                           res.Add(E("DSPACCNAME", E("DSPDISPNAME", name)))
                           res.Add(E("RPAMT", E("RPSUBAMT", subAmt), E("RPMAINAMT", main)))
                       End Sub
            line("Opening Balance", Amt(cb.Sum(Function(l) l.Op)), "")
            For Each l In cb.Where(Function(a) a.Op <> 0) : line(l.Name, "", Amt(l.Op)) : Next
            For Each kv In receipts : line(kv.Key, Amt(kv.Value), "") : Next
            For Each kv In payments : line(kv.Key, Amt(kv.Value), "") : Next
            line("Closing Balance", Amt(cb.Sum(Function(l) l.Cl)), "")
            For Each l In cb.Where(Function(a) a.Cl <> 0) : line(l.Name, "", Amt(l.Cl)) : Next
            Return Flat(res)
        End Function

        Private Function Parties(db As Db) As List(Of DataRow)
            Return db.Query("SELECT l.* FROM tl_ledger l WHERE l.`$Parent` IN (SELECT `$Name` FROM tl_group WHERE `$Name` IN ('Sundry Debtors','Sundry Creditors')" &
                " OR `$Parent` IN ('Sundry Debtors','Sundry Creditors')) ORDER BY l.`$Name`").Rows.Cast(Of DataRow)().ToList()
        End Function

        ''' <summary>Parties with their contact person, mobile, phone and e-mail.</summary>
        Public Function LedgerEmail(r As Req, db As Db) As String
            Dim res As New List(Of XElement)
            For Each l In Parties(db)
                res.Add(E("ACCTYPENAME", Str(l("$Name"))))
                res.Add(E("DSPLEDCONTACTPERSON", Str(l("$LedgerContact"))))
                res.Add(E("DSPLEDMOBILE", Str(l("$LedgerMobile"))))
                res.Add(E("DSPLEDCONTACT", Str(l("$LedgerPhone"))))
                res.Add(E("DSPLEDEMAIL", Str(l("$EMail"))))
            Next
            Return Flat(res)
        End Function

        ''' <summary>Parties with their GST registration, numbered; each party's fields flat under ENVELOPE,
        ''' from MULTILEDSLNO to PARTYGSTIN (the add-in wraps each run in its own TITLE).</summary>
        Public Function PartyGstin(r As Req, db As Db) As String
            Dim res As New List(Of XElement)
            Dim n = 0
            For Each l In Parties(db)
                n += 1
                res.AddRange({E("MULTILEDSLNO", n.ToString(Inv)), E("MULTILEDLEDNAME", Str(l("$Name"))),
                    E("MULTILEDADDRESS", String.Join(", ", {"$Address1", "$Address2", "$Address3"}.Select(Function(a) Str(l(a))).Where(Function(a) a <> ""))),
                    E("COUNTRYNAME", Str(l("$CountryName"))), E("LEDSTATENAME", Str(l("$LedStateName"))),
                    E("GSTREGISTRATIONTYPE", Str(l("$GSTRegistrationType"))), E("PARTYGSTIN", Str(l("$PartyGSTIN")))})
            Next
            Return Flat(res)
        End Function

        ''' <summary>GST rates set on stock groups and items, each with its own HSN and rates (a group with its item count).</summary>
        Public Function GstRates(r As Req, db As Db) As String
            Dim applFrom = db.Scalar("SELECT `$GSTApplicableDate` FROM tl_company ORDER BY (`$IsCurrent` = 'Yes') DESC LIMIT 1")
            Dim items = db.Query("SELECT * FROM tl_stockitem ORDER BY `$Name`").Rows.Cast(Of DataRow)().ToList()
            Dim res As New List(Of XElement)
            ' One record each: GSTMASTERITEMSRATE (the add-in adds its empty GSTITEMOFRATECOUNT), the
            ' record's own details, then GSTITEMOFGRPRATECOUNT (a group's item count).
            Dim emit = Sub(x As DataRow, count As String)
                           res.Add(E("GSTMASTERITEMSRATE", Str(x("$Name"))))
                           res.Add(E("GSTAPPLFROM", If(applFrom Is Nothing, "", DDate(CDate(applFrom)))))
                           res.Add(E("GSTHSNCODE", Str(x("$HSNCode"))))
                           res.Add(E("GSTTAXTYPE", If(Dec(x("$IntegratedTax")) = 0, "Exempt", "Taxable")))
                           res.Add(E("IGSTRATE", Dec(x("$IntegratedTax")).ToString("0.##", Inv)))
                           res.Add(E("CGSTRATE", Dec(x("$CentralTax")).ToString("0.##", Inv)))
                           res.Add(E("SGSTRATE", Dec(x("$StateTax")).ToString("0.##", Inv)))
                           res.Add(E("GSTADDITIONALCESS", Dec(x("$Cess")).ToString("0.##", Inv)))
                           res.Add(E("GSTITEMOFGRPRATECOUNT", count))
                       End Sub
            For Each g As DataRow In db.Query("SELECT * FROM tl_stockgroup WHERE `$IntegratedTax` <> 0 OR `$HSNCode` <> '' ORDER BY `$Name`").Rows
                emit(g, items.Where(Function(i) Str(i("$Parent")) = Str(g("$Name"))).Count().ToString(Inv))
            Next
            For Each i In items.Where(Function(x) Dec(x("$IntegratedTax")) <> 0 OrElse Str(x("$HSNCode")) <> "")
                emit(i, "")
            Next
            Return Flat(res)
        End Function

        ''' <summary>Units with their formal names and the unit quantity code they report as.</summary>
        Public Function GstUnits(r As Req, db As Db) As String
            Dim res As New List(Of XElement)
            For Each u As DataRow In db.Query("SELECT * FROM tl_unit ORDER BY `$Name`").Rows
                res.Add(E("GSTUQCSETUPSYMBOL", Str(u("$Name"))))
                res.Add(E("GSTUQCSETUPFORMALNAME", Str(u("$FormalName"))))
                res.Add(E("GSTREPUOM", (Str(u("$Name")) & "-" & Str(u("$FormalName"))).ToUpperInvariant()))
            Next
            Return Flat(res)
        End Function

        ''' <summary>Fixed-asset ledgers: opening, additions (put to use 180 days or more / less before the period's end), depreciation, closing.</summary>
        Public Function FixedAssets(r As Req, db As Db) As String
            Dim b As New Books(db, r.FromDate, r.ToDate)
            Dim res As New List(Of XElement)
            For Each l In b.LedgersInOrder().Where(Function(a) a.Primary.Name = "Fixed Assets" AndAlso a.HasAmounts)
                Dim adds = db.Query("SELECT v.`$Date`, e.`$Amount` FROM tl_ledgerentry e JOIN tl_voucher v ON v.`$MasterID` = e.`$VoucherID` WHERE e.`$LedgerName` = ? AND e.`$Amount` < 0" &
                    " AND v.`$Date` >= ? AND v.`$Date` <= ? AND " & Books.InBooks, l.Name, r.FromDate, r.ToDate).Rows.Cast(Of DataRow)().ToList()
                Dim longer = adds.Where(Function(x) (r.ToDate - CDate(x(0))).Days >= 180).Sum(Function(x) Dec(x(1)))
                res.Add(E("TNETSAVCHNAME", E("TNETSAVCHDISPNAME", l.Name)))
                res.Add(E("TNETSAFARDAYS", E("TNETSAFARDAYS1", Amt(longer)), E("TNETSAFARDAYS2", Amt(l.Dr - longer))))
                res.Add(E("TNETSAFAROPBAL", Amt(l.Op)))
                res.Add(E("TNETSAFARADDITIONS", Amt(l.Dr)))
                res.Add(E("TNETSAFARDEPRN", Amt(l.Cr)))
                res.Add(E("TNETSAFARCLBAL", Amt(l.Cl)))
            Next
            Return Flat(res)
        End Function

        ''' <summary>Advances outstanding: loans and advances given, suppliers paid ahead (Dr), customers' advances (Cr).</summary>
        Public Function PendingAdvances(r As Req, db As Db) As String
            Dim b As New Books(db, r.FromDate, r.ToDate)
            Dim res As New List(Of XElement)
            For Each l In b.LedgersInOrder()
                Dim chain As New List(Of String)
                Dim g = l.Up
                Do While g IsNot Nothing : chain.Add(g.Name) : g = g.Up : Loop
                Dim advance = chain.Contains("Loans & Advances (Asset)") OrElse (chain.Contains("Sundry Creditors") AndAlso l.Cl < 0) OrElse (chain.Contains("Sundry Debtors") AndAlso l.Cl > 0)
                If Not advance OrElse l.Cl = 0 Then Continue For
                res.Add(E("TNETSAPENDINGADVANCEPARTICULARS", l.Name))
                res.Add(E("TNETSAPENDINGADVANCEOPBAL", Amt(l.Op)))
                res.Add(E("TNETSAPENDINGADVANCETRANSACTIONS", E("TNETSAPENDINGADVANCEDEBIT", Amt(l.Dr)), E("TNETSAPENDINGADVANCECREDIT", Amt(l.Cr))))
                res.Add(E("TNETSAPENDINGADVANCECLBAL", Amt(l.Cl)))
            Next
            Return Flat(res)
        End Function

        ''' <summary>Relative size factor per ledger: its largest entry against the average of its other entries.</summary>
        Public Function RelativeSize(r As Req, db As Db) As String
            Dim b As New Books(db, r.FromDate, r.ToDate)
            Dim rows = db.Query("SELECT e.`$LedgerName` AS l, ABS(e.`$Amount`) AS a FROM tl_ledgerentry e JOIN tl_voucher v ON v.`$MasterID` = e.`$VoucherID`" &
                " WHERE v.`$Date` >= ? AND v.`$Date` <= ? AND " & Books.InBooks, r.FromDate, r.ToDate).Rows.Cast(Of DataRow)()
            Dim res As New List(Of XElement)
            For Each l In b.LedgersInOrder()
                Dim amounts = rows.Where(Function(x) Str(x("l")) = l.Name).Select(Function(x) Dec(x("a"))).OrderByDescending(Function(a) a).ToList()
                If amounts.Count = 0 Then Continue For
                Dim others = amounts.Skip(1).ToList()
                Dim avgOthers = If(others.Count = 0, 0D, others.Average())
                res.Add(E("SAACCNAME", E("SADISPNAME", l.Name)))
                res.Add(E("TNETSARSFPRIMARY", l.Primary.Name))
                res.Add(E("TNETSARSFPARENT", l.Parent))
                res.Add(E("TNETSARSFHIGHESTAMOUNT", Num(amounts(0))))
                res.Add(E("TNETSARSFAVGAMOUNT", Num(Math.Round(amounts.Average(), 2))))
                res.Add(E("TNETSARSFCOUNT", amounts.Count.ToString(Inv)))
                res.Add(E("TNETSARSFVALUE", If(avgOthers = 0, "", (amounts(0) / avgOthers).ToString("0.00", Inv))))
            Next
            Return Flat(res)
        End Function

        ''' <summary>The open company's GST registration.</summary>
        Public Function CompanyGst(r As Req, db As Db) As String
            Dim t = db.Query("SELECT * FROM tl_company ORDER BY (`$Name` = ?) DESC, (`$IsCurrent` = 'Yes') DESC LIMIT 1", r.Company)
            If t.Rows.Count = 0 Then Return Empty
            Dim c = t.Rows(0)
            Dim on_ = If(Str(c("$GSTRegistrationNumber")) <> "", "Yes", "No")
            ' Several GST and e-way bill settings are fixed here, whatever the company holds:
            ' GSTR1 periodicity is Monthly, the e-way bill and other flags are No, and their dates
            ' and amounts are empty. The real program reports each company's own settings.
            Return Flat({E("LOGICALFIELD", on_), E("STATENAME", Str(c("$StateName"))), E("GSTREGISTRATIONTYPE", Str(c("$GSTRegistrationType"))),
                E("ISOTHTERRITORYASSESSEE", "No"), E("GSTREGNUMBER", Str(c("$GSTRegistrationNumber"))),
                E("GSTAPPLICABLEDATE", If(IsDBNull(c("$GSTApplicableDate")), "", DDate(CDate(c("$GSTApplicableDate"))))),
                E("GSTR1PERIODICITY", "Monthly"), E("ISEWAYBILLAPPLICABLE", "No"), E("EWAYBILLAPPLICABLEDATE", ""), E("EWAYBILLAPPLICABLEAMOUNT", ""),
                E("EWAYBILLAPPLICABLETYPE", ""), E("ISEWAYBILLAPPLICABLEFORINTRA", "No"), E("ADDRESSNAME", Str(c("$Address"))),
                E("ISGSTADVRCPTON", "No"), E("ISGSTRCON", "No"), E("GSTSHOWALTERLUTDETAILS", "No")})
        End Function
    End Module
End Namespace
