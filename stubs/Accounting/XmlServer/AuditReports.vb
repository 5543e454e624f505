' Part of the XML/HTTP stand-in for the accounting program (see Server.vb): the audit reports the add-in's
' exception checks ask for by name (repeated amounts, vouchers on holidays, each ledger's highest and
' lowest transaction, transfers between banks), computed from the vouchers in the books.
Imports System.Data
Imports System.Xml.Linq

Namespace XmlServer
    Public Module AuditReports
        ''' <summary>The ledger lines of the period's vouchers in the books: ledger l, voucher vid, amount a.</summary>
        Private Function Entries(r As Req, db As Db) As ILookup(Of String, DataRow)
            Return db.Query("SELECT e.`$LedgerName` AS l, e.`$VoucherID` AS vid, e.`$Amount` AS a FROM tl_ledgerentry e JOIN tl_voucher v ON v.`$MasterID` = e.`$VoucherID`" &
                " WHERE e.`$Amount` <> 0 AND v.`$Date` >= ? AND v.`$Date` <= ? AND " & Books.InBooks, r.FromDate, r.ToDate).Rows.Cast(Of DataRow)().
                ToLookup(Function(x) Str(x("l")), StringComparer.OrdinalIgnoreCase)
        End Function

        ''' <summary>Each ledger's amounts (same side) that two or more vouchers carry, with the number of those vouchers;
        ''' TNETSAShowPrimary adds the ledger's primary group. The amount and the count sit in the balance block.</summary>
        Public Function RepeatedValues(r As Req, db As Db) As String
            Dim b As New Books(db, r.FromDate, r.ToDate)
            Dim lines = Entries(r, db)
            Dim res As New List(Of XElement)
            For Each l In b.LedgersInOrder()
                For Each g In lines(l.Name).GroupBy(Function(x) Dec(x("a"))).OrderByDescending(Function(x) Math.Abs(x.Key))
                    Dim n = g.Select(Function(x) Str(x("vid"))).Distinct().Count()
                    If n < 2 Then Continue For
                    res.Add(E("TNETSAACCNAME", E("TNETSADISPNAME", l.Name)))
                    If r.Flag("TNETSAShowPrimary") Then res.Add(E("TNETSAPRIMARYNAME", l.Primary.Name))
                    res.Add(E("TNETSATBPREVYRBAL", E("TNETSATBPREVYRCLBAL", E("TNETSATBPREVYRCLDRBAL", E("TNETSARVTAMOUNT", Num(g.Key))),
                        E("TNETSATBPREVYRCLCRBAL", n.ToString(Inv)))))
                Next
            Next
            Return Flat(res)
        End Function

        ''' <summary>Why a day is a holiday: a national holiday of fixed date, or the weekly Sunday; "" on a working day.</summary>
        Private Function Holiday(d As Date) As String
            Select Case d.ToString("MMdd", Inv)
                Case "0126" : Return "Republic Day"
                Case "0815" : Return "Independence Day"
                Case "1002" : Return "Gandhi Jayanti"
            End Select
            Return If(d.DayOfWeek = DayOfWeek.Sunday, "Sunday", "")
        End Function

        ''' <summary>The vouchers dated on a holiday, each with its day, reason, party (else first ledger) and the party's amount,
        ''' and the ledger on the other side with its amount.</summary>
        Public Function HolidayVouchers(r As Req, db As Db) As String
            Dim res As New List(Of XElement)
            For Each v In Vouchers.Load(db, "v.`$Date` >= ? AND v.`$Date` <= ? AND " & Books.InBooks, r.FromDate, r.ToDate)
                Dim d = CDate(v.Row("$Date"))
                If Holiday(d) = "" Then Continue For
                Dim party = v.F("$PartyLedgerName").IfEmpty(v.Ledger.Select(Function(x) Str(x("$LedgerName"))).FirstOrDefault())
                Dim amount = v.Ledger.Where(Function(x) Str(x("$LedgerName")) = party).Sum(Function(x) Dec(x("$Amount")))
                Dim other = v.Ledger.Where(Function(x) Str(x("$LedgerName")) <> party).OrderByDescending(Function(x) Math.Abs(Dec(x("$Amount")))).FirstOrDefault()
                Dim oa = If(other Is Nothing, 0D, Dec(other("$Amount")))
                res.AddRange({E("DSPVCHDATE", DDate(d)), E("DSPHOLIDAYVCHDAY", d.DayOfWeek.ToString()), E("DSPHOLIDAYVCHREASON", Holiday(d)),
                    E("TNETSAHOLIDAYVCHPARTICULARS", party), E("TNETSAVCHMANUALSAMPLING", ""), E("DSPVCHTYPE", v.F("$VoucherTypeName")),
                    E("DSPVCHNUMBER", v.F("$VoucherNumber")), E("TNETSAHOLIDAYVCHAMOUNT", Num(amount)), E("TNETSAVCHAUDITSTATUS", ""), E("TNETSAVCHAUDITNOTE", ""),
                    E("DSPVCHEXPLACCOUNT", If(other Is Nothing, "", Str(other("$LedgerName")))),
                    E("DSPVCHEXPLVALUE", E("DSPVCHEXPLDRAMTEXCELEXPORT", If(oa < 0, Amt(oa), "")), E("DSPVCHEXPLCRAMTEXCELEXPORT", If(oa > 0, Amt(oa), "")))})
            Next
            Return Flat(res)
        End Function

        ''' <summary>Each ledger's highest and lowest transaction of the period, their difference and that difference as a
        ''' percentage of the lowest; every value in a block of its own (the add-in reads them as five tables in order).</summary>
        Public Function HighLow(r As Req, db As Db) As String
            Dim b As New Books(db, r.FromDate, r.ToDate)
            Dim lines = Entries(r, db)
            Dim res As New List(Of XElement)
            For Each l In b.LedgersInOrder()
                Dim amounts = lines(l.Name).Select(Function(x) Math.Abs(Dec(x("a")))).ToList()
                If amounts.Count = 0 Then Continue For
                Dim hi = amounts.Max(), lo = amounts.Min()
                res.Add(E("TNETSAACCNAME", E("TNETSADISPNAME", l.Name)))
                res.Add(E("TNETSAHIGHESTVALUE", E("TNETSAHIGHESTVALUEA", Num(hi))))
                res.Add(E("TNETSALOWESTVALUE", E("TNETSALOWESTVALUEA", Num(lo))))
                res.Add(E("TNETSAVALUEDIFF", E("TNETSAVALUEDIFFA", Num(hi - lo))))
                res.Add(E("TNETSAVALUERANGE", E("TNETSAVALUERANGEA", ((hi - lo) / lo * 100).ToString("0.00", Inv))))
            Next
            Return Flat(res)
        End Function

        ''' <summary>The vouchers that move money between two bank accounts (or overdrafts): a line for each bank of the voucher,
        ''' its date, type and number on the first line only, and the cheque's date.</summary>
        Public Function InterBank(r As Req, db As Db) As String
            Dim b As New Books(db, r.FromDate, r.ToDate)
            Dim banks = Named.CashBank(b, {"Bank Accounts", "Bank OD A/c"}).Select(Function(l) l.Name).ToList()
            Dim res As New List(Of XElement)
            For Each v In Vouchers.Load(db, "v.`$Date` >= ? AND v.`$Date` <= ? AND " & Books.InBooks, r.FromDate, r.ToDate)
                Dim bankLines = v.Ledger.Where(Function(x) banks.Contains(Str(x("$LedgerName")))).ToList()
                If bankLines.Select(Function(x) Str(x("$LedgerName"))).Distinct().Count() < 2 Then Continue For
                For Each x In bankLines
                    Dim first = x Is bankLines(0), a = Dec(x("$Amount"))
                    res.AddRange({E("DSPVCHDATE", If(first, DDate(CDate(v.Row("$Date"))), "")), E("TNETSABANKPARTICULARS", Str(x("$LedgerName"))),
                        E("DSPVCHTYPE", If(first, v.F("$VoucherTypeName"), "")), E("DSPVCHNUMBER", If(first, v.F("$VoucherNumber"), "")),
                        E("TNETSAVCHDRAMT", If(a < 0, Amt(a), "")), E("TNETSAVCHCRAMT", If(a > 0, Amt(a), "")),
                        E("TNETSAINSTRUMENTDATE", If(IsDBNull(v.Row("$InstrumentDate")), "", DDate(CDate(v.Row("$InstrumentDate"))))),
                        E("TNETSABANKDATE", ""), E("TNETSANOOFDELAYEDDAYS", ""), E("TNETSAVCHAUDITSTATUS", ""), E("TNETSAVCHAUDITNOTE", "")})
                Next
            Next
            Return Flat(res)
        End Function
    End Module
End Namespace
