' Part of the XML/HTTP stand-in for the accounting program (see Server.vb): stock positions at average
' cost and the inventory reports (Stock Summary, Stock Vouchers, Item Daily, NegativeStock).
Imports System.Data
Imports System.Xml.Linq

Namespace XmlServer
    Public Class StockPos
        Public Name As String, Parent As String, Unit As String, Godown As String
        Public OpQty, OpVal, InQty, InVal, OutQty, OutVal, ClQty, ClVal, Cons As Decimal
        Public Sub Add(o As StockPos)
            OpQty += o.OpQty : OpVal += o.OpVal : InQty += o.InQty : InVal += o.InVal : OutQty += o.OutQty
            OutVal += o.OutVal : ClQty += o.ClQty : ClVal += o.ClVal : Cons += o.Cons
        End Sub
    End Class

    Public Module Stock
        ''' <summary>SQL condition on tl_voucher v: the voucher moves stock.</summary>
        Public Const Moves As String = "v.`$IsCancelled` <> 'Yes' AND v.`$IsOptional` <> 'Yes' AND v.`$VoucherTypeName` NOT IN (SELECT `$Name` FROM tl_vouchertype WHERE `$Parent` IN ('Sales Order','Purchase Order','Memorandum','Physical Stock'))"

        ''' <summary>Every item's opening, inwards, outwards and closing for the period (values positive).</summary>
        Public Function Items(db As Db, f As Date, t As Date, Optional byGodown As Boolean = False) As List(Of StockPos)
            Dim gd = If(byGodown, "ie.`$GodownName`", "''")
            ' Moves leaves out every voucher whose type has Physical Stock as its parent in
            ' tl_vouchertype, so a stock count never changes these quantities. In the accounting
            ' program, a physical stock voucher brings the book quantity to the counted one.
            Dim sql = "SELECT i.`$Name`, i.`$Parent`, i.`$BaseUnits`, i.`$GodownName` AS mgd_, i.`$OpeningBalance`, i.`$OpeningValue`, " & gd & " AS gd_," &
                " COALESCE(SUM(CASE WHEN v.`$Date` < ? AND ie.`$IsDeemedPositive` = 'Yes' THEN ie.`$ActualQty` END), 0) AS piq," &
                " COALESCE(SUM(CASE WHEN v.`$Date` < ? AND ie.`$IsDeemedPositive` = 'Yes' THEN ABS(ie.`$Amount`) END), 0) AS piv," &
                " COALESCE(SUM(CASE WHEN v.`$Date` < ? AND ie.`$IsDeemedPositive` <> 'Yes' THEN ie.`$ActualQty` END), 0) AS poq," &
                " COALESCE(SUM(CASE WHEN v.`$Date` >= ? AND v.`$Date` <= ? AND ie.`$IsDeemedPositive` = 'Yes' THEN ie.`$ActualQty` END), 0) AS iq," &
                " COALESCE(SUM(CASE WHEN v.`$Date` >= ? AND v.`$Date` <= ? AND ie.`$IsDeemedPositive` = 'Yes' THEN ABS(ie.`$Amount`) END), 0) AS iv," &
                " COALESCE(SUM(CASE WHEN v.`$Date` >= ? AND v.`$Date` <= ? AND ie.`$IsDeemedPositive` <> 'Yes' THEN ie.`$ActualQty` END), 0) AS oq," &
                " COALESCE(SUM(CASE WHEN v.`$Date` >= ? AND v.`$Date` <= ? AND ie.`$IsDeemedPositive` <> 'Yes' THEN ABS(ie.`$Amount`) END), 0) AS ov" &
                " FROM tl_stockitem i LEFT JOIN (tl_inventoryentry ie JOIN tl_voucher v ON v.`$MasterID` = ie.`$VoucherID` AND " & Moves & ")" &
                " ON ie.`$StockItemName` = i.`$Name` GROUP BY i.`$Name`, gd_ ORDER BY i.`$Name`, gd_"
            Dim rows = db.Query(sql, f, f, f, f, t, f, t, f, t, f, t).Rows.Cast(Of DataRow)().ToList()
            Dim res As New List(Of StockPos)
            For Each name In rows.Select(Function(r) Str(r("$Name"))).Distinct()
                Dim mine = rows.Where(Function(r) Str(r("$Name")) = name).ToList()
                Dim m = mine(0)
                Dim mOpQ = Dec(m("$OpeningBalance")), mOpV = Dec(m("$OpeningValue"))
                ' Average cost: before the period, then over the period, for the item as a whole.
                Dim pre = Avg(mOpV + mine.Sum(Function(r) Dec(r("piv"))), mOpQ + mine.Sum(Function(r) Dec(r("piq"))))
                Dim opQ = mOpQ + mine.Sum(Function(r) Dec(r("piq")) - Dec(r("poq")))
                ' The closing is valued at the average cost rounded to the paisa, as the ODBC side's StockItem does.
                Dim avgCost = Math.Round(Avg(opQ * pre + mine.Sum(Function(r) Dec(r("iv"))), opQ + mine.Sum(Function(r) Dec(r("iq")))), 2)
                Dim places = mine.Select(Function(r) Str(r("gd_"))).ToList()
                If byGodown AndAlso Not places.Contains(Str(m("mgd_"))) AndAlso mOpQ <> 0 Then places.Add(Str(m("mgd_")))
                For Each place In places.Distinct().Where(Function(p) Not byGodown OrElse p <> "")
                    Dim r = mine.FirstOrDefault(Function(x) Str(x("gd_")) = place)
                    Dim own = If(Not byGodown OrElse place = Str(m("mgd_")), 1D, 0D)
                    Dim s As New StockPos With {.Name = name, .Parent = Str(m("$Parent")), .Unit = Str(m("$BaseUnits")), .Godown = place}
                    If r IsNot Nothing Then
                        s.OpQty = own * mOpQ + Dec(r("piq")) - Dec(r("poq"))
                        s.InQty = Dec(r("iq")) : s.InVal = Dec(r("iv")) : s.OutQty = Dec(r("oq")) : s.OutVal = Dec(r("ov"))
                    Else
                        s.OpQty = own * mOpQ
                    End If
                    s.OpVal = Math.Round(s.OpQty * pre, 2)
                    s.ClQty = s.OpQty + s.InQty - s.OutQty
                    s.ClVal = Math.Round(s.ClQty * avgCost, 2)
                    s.Cons = s.OpVal + s.InVal - s.ClVal
                    res.Add(s)
                Next
            Next
            Return res
        End Function

        Private Function Avg(v As Decimal, q As Decimal) As Decimal
            If q = 0 Then Return 0
            Return v / q
        End Function

        ''' <summary>One report line: the name block and its DSPSTKINFO (values Dr negative, sales Cr positive).</summary>
        Public Function Line(name As String, s As StockPos, Optional godownLine As Boolean = False) As XElement()
            Dim gp = s.OutVal - s.Cons
            Dim nameEl = If(godownLine, E("SSBATCHNAME", E("SSGODOWN", name)), E("DSPACCNAME", E("DSPDISPNAME", name)))
            Return {nameEl, E("DSPSTKINFO",
                E("DSPSTKOP", E("DSPOPQTY", Qty(s.OpQty)), E("DSPOPRATE", Rate(s.OpVal, s.OpQty)), E("DSPOPAMTA", Amt(-s.OpVal))),
                E("DSPSTKIN", E("DSPINQTY", Qty(s.InQty)), E("DSPINRATE", Rate(s.InVal, s.InQty)), E("DSPDRAMTA", Amt(-s.InVal))),
                E("DSPSTKOUT", E("DSPOUTQTY", Qty(s.OutQty)), E("DSPOUTRATE", Rate(s.OutVal, s.OutQty)), E("DSPNETTCRAMTA", Amt(s.OutVal)),
                    E("DSPCONSAMT", Amt(-s.Cons)), E("DSPGPAMT", Amt(gp)), E("DSPGPPERC", If(s.OutVal = 0, "", (gp / s.OutVal * 100).ToString("0.00", Inv)))),
                E("DSPSTKCL", E("DSPCLQTY", Qty(s.ClQty)), E("DSPCLRATE", Rate(s.ClVal, s.ClQty)), E("DSPCLAMTA", Amt(-s.ClVal))))}
        End Function

        ''' <summary>Stock Summary (and NegativeStock): items, or stock groups with their items, for the period.</summary>
        Public Function Summary(r As Req, db As Db, Optional negativeOnly As Boolean = False) As String
            Dim itemWise = r.Flag("IsItemWise")
            Dim explode = r.Flag("ExplodeFlag")
            Dim all = r.Flag("DSPShowAllAccounts")
            Dim itemList = Items(db, r.FromDate, r.ToDate)
            Dim show = Function(s As StockPos) all OrElse s.OpQty <> 0 OrElse s.InQty <> 0 OrElse s.OutQty <> 0 OrElse s.ClQty <> 0
            Dim res As New List(Of XElement)
            If itemWise OrElse negativeOnly Then
                Dim places = If(explode AndAlso Not negativeOnly, Items(db, r.FromDate, r.ToDate, True), New List(Of StockPos))
                For Each s In itemList.Where(show)
                    If negativeOnly AndAlso s.ClQty >= 0 Then Continue For
                    res.AddRange(Line(s.Name, s))
                    For Each g In places.Where(Function(p) p.Name = s.Name AndAlso show(p))
                        res.AddRange(Line(g.Godown, g, True))
                    Next
                Next
                Return Flat(res)
            End If
            Dim groups = db.Query("SELECT `$Name`, `$Parent` FROM tl_stockgroup ORDER BY `$Name`").Rows.Cast(Of DataRow)().
                Select(Function(x) Tuple.Create(Str(x("$Name")), Str(x("$Parent")))).ToList()
            Dim total As Func(Of String, StockPos) = Nothing
            total = Function(g As String)
                        Dim s As New StockPos
                        For Each i In itemList.Where(Function(x) x.Parent = g) : s.Add(i) : Next
                        For Each sub_ In groups.Where(Function(x) x.Item2 = g) : s.Add(total(sub_.Item1)) : Next
                        Return s
                    End Function
            Dim emit As Action(Of String) = Nothing
            ' A group's children, sub-groups and items together, in name order.
            emit = Sub(g As String)
                       Dim children = groups.Where(Function(x) x.Item2 = g).Select(Function(x) Tuple.Create(x.Item1, total(x.Item1), True)).
                           Concat(itemList.Where(Function(x) x.Parent = g).Select(Function(x) Tuple.Create(x.Name, x, False)))
                       For Each c In children.OrderBy(Function(x) x.Item1, StringComparer.OrdinalIgnoreCase)
                           If Not show(c.Item2) Then Continue For
                           If c.Item3 Then
                               res.AddRange(Line(c.Item1, c.Item2))
                               If explode Then emit(c.Item1)
                           ElseIf explode OrElse g = "" Then
                               res.AddRange(Line(c.Item1, c.Item2))
                           End If
                       Next
                   End Sub
            emit("")
            Return Flat(res)
        End Function

        ''' <summary>One stock item's movements voucher by voucher with the running closing (Stock Vouchers).</summary>
        Public Function Vouchers(r As Req, db As Db) As String
            Dim item = r.V("STOCKITEMNAME")
            Dim res As New List(Of XElement)
            For Each s In Items(db, r.FromDate, r.ToDate).Where(Function(x) item = "" OrElse String.Equals(x.Name, item, StringComparison.OrdinalIgnoreCase))
                Dim q = s.OpQty, v = s.OpVal
                Dim avgCost = If(s.OpQty + s.InQty = 0, 0D, (s.OpVal + s.InVal) / (s.OpQty + s.InQty))
                For Each m As DataRow In Movements(db, s.Name, r.FromDate, r.ToDate).Rows
                    Dim inward = Str(m("$IsDeemedPositive")) = "Yes"
                    Dim mq = Dec(m("$ActualQty")), mv = Math.Abs(Dec(m("$Amount")))
                    q += If(inward, mq, -mq)
                    v = Math.Round(q * avgCost, 2)
                    Dim party = Str(m("$PartyLedgerName"))
                    If party = "" Then party = Str(m("$LedgerName"))
                    res.Add(E("DSPVCHDATE", DDate(CDate(m("$Date")))))
                    res.Add(E("DSPVCHITEMACCOUNT", party))
                    res.Add(E("DSPVCHTYPE", Str(m("$VoucherTypeName"))))
                    res.Add(E("DSPINBLOCK", E("DSPVCHINQTY", If(inward, Qty(mq), "")), E("DSPVCHINRATE", If(inward, Rate(mv, mq), "")), E("DSPVCHINAMT", If(inward, Amt(mv), ""))))
                    res.Add(E("DSPOUTBLOCK", E("DSPVCHOUTQTY", If(inward, "", Qty(mq))), E("DSPVCHOUTRATE", If(inward, "", Rate(mv, mq))), E("DSPVCHNETTOUTAMT", If(inward, "", Amt(mv)))))
                    res.Add(E("DSPCLBLOCK", E("DSPVCHCLQTY", Qty(q)), E("DSPVCHCLRATE", Rate(v, q)), E("DSPVCHCLAMT", Amt(v))))
                Next
            Next
            Return Flat(res)
        End Function

        Private Function Movements(db As Db, item As String, f As Date, t As Date) As DataTable
            Return db.Query("SELECT v.`$Date`, v.`$VoucherTypeName`, v.`$VoucherNumber`, v.`$PartyLedgerName`, ie.* FROM tl_inventoryentry ie" &
                " JOIN tl_voucher v ON v.`$MasterID` = ie.`$VoucherID` AND " & Moves & " WHERE ie.`$StockItemName` = ? AND v.`$Date` >= ? AND v.`$Date` <= ?" &
                " ORDER BY v.`$Date`, v.`$MasterID`, ie.`$LineNo`", item, f, t)
        End Function

        ''' <summary>One stock item dd by dd (Item Daily): inwards, outwards and closing per dd with movements.</summary>
        Public Function Daily(r As Req, db As Db) As String
            Dim item = r.V("STOCKITEMNAME")
            Dim s = Items(db, r.FromDate, r.ToDate).FirstOrDefault(Function(x) String.Equals(x.Name, item, StringComparison.OrdinalIgnoreCase))
            If s Is Nothing Then Return Empty
            Dim avgCost = If(s.OpQty + s.InQty = 0, 0D, (s.OpVal + s.InVal) / (s.OpQty + s.InQty))
            Dim q = s.OpQty
            Dim res As New List(Of XElement)
            For Each dd In Movements(db, s.Name, r.FromDate, r.ToDate).Rows.Cast(Of DataRow)().GroupBy(Function(m) CDate(m("$Date")))
                Dim iq = dd.Where(Function(m) Str(m("$IsDeemedPositive")) = "Yes").Sum(Function(m) Dec(m("$ActualQty")))
                Dim iv = dd.Where(Function(m) Str(m("$IsDeemedPositive")) = "Yes").Sum(Function(m) Math.Abs(Dec(m("$Amount"))))
                Dim oq = dd.Where(Function(m) Str(m("$IsDeemedPositive")) <> "Yes").Sum(Function(m) Dec(m("$ActualQty")))
                Dim ov = dd.Where(Function(m) Str(m("$IsDeemedPositive")) <> "Yes").Sum(Function(m) Math.Abs(Dec(m("$Amount"))))
                q += iq - oq
                res.Add(E("DSPPERIOD", DDate(dd.Key)))
                res.Add(E("DSPSTKINFO",
                    E("DSPSTKIN", E("DSPINQTY", Qty(iq)), E("DSPDRAMTA", Amt(-iv))),
                    E("DSPSTKOUT", E("DSPOUTQTY", Qty(oq)), E("DSPNETTCRAMTA", Amt(ov))),
                    E("DSPSTKCL", E("DSPCLQTY", Qty(q)), E("DSPCLAMTA", Amt(-Math.Round(q * avgCost, 2))))))
            Next
            Return Flat(res)
        End Function
    End Module
End Namespace
