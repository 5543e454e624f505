' Part of the XML/HTTP stand-in for the accounting program (see Server.vb): the group tree with every
' ledger's opening, debit, credit and closing for a period, computed from the vouchers in MariaDB.
Imports System.Data

Namespace XmlServer
    Public Class Acct
        Public Name As String, Parent As String, IsLedger As Boolean
        Public Sort As Integer, IsRevenue As Boolean, AffectsGP As Boolean, DeemedPositive As Boolean
        Public Op As Decimal, Dr As Decimal, Cr As Decimal    ' Dr < 0, Cr > 0
        Public Row As DataRow
        Public Children As New List(Of Acct)
        Public Up As Acct
        Public ReadOnly Property Cl As Decimal
            Get
                Return Op + Dr + Cr
            End Get
        End Property
        Public ReadOnly Property Primary As Acct
            Get
                Dim a = Me
                Do While a.Up IsNot Nothing
                    a = a.Up
                Loop
                Return a
            End Get
        End Property
        Public ReadOnly Property HasAmounts As Boolean
            Get
                Return Op <> 0 OrElse Dr <> 0 OrElse Cr <> 0
            End Get
        End Property
    End Class

    Public Class Books
        ''' <summary>Vouchers of these base types post nothing to the books.</summary>
        Public Const NotInBooks As String = "('Sales Order','Purchase Order','Memorandum','Delivery Note','Receipt Note','Attendance','Rejections In','Rejections Out','Physical Stock')"
        ''' <summary>SQL condition on tl_voucher v: the voucher counts in the books.</summary>
        Public Const InBooks As String = "v.`$IsCancelled` <> 'Yes' AND v.`$IsOptional` <> 'Yes' AND v.`$VoucherTypeName` NOT IN (SELECT `$Name` FROM tl_vouchertype WHERE `$Parent` IN " & NotInBooks & ")"

        Public Groups As New Dictionary(Of String, Acct)(StringComparer.OrdinalIgnoreCase)
        Public Ledgers As New Dictionary(Of String, Acct)(StringComparer.OrdinalIgnoreCase)
        Public Roots As New List(Of Acct)
        Public StockOp As Decimal, StockCl As Decimal       ' stock value (Dr, negative) at the period's ends
        Public FromDate As Date, ToDate As Date

        Public Sub New(db As Db, fromDate As Date, toDate As Date)
            Me.FromDate = fromDate : Me.ToDate = toDate
            For Each r As DataRow In db.Query("SELECT * FROM tl_group ORDER BY `$SortPosition`, `$Name`").Rows
                Dim g As New Acct With {.Name = Str(r("$Name")), .Parent = Str(r("$Parent")), .Sort = CInt(Dec(r("$SortPosition"))), .Row = r,
                    .IsRevenue = Str(r("$IsRevenue")) = "Yes", .AffectsGP = Str(r("$AffectsGrossProfit")) = "Yes", .DeemedPositive = Str(r("$IsDeemedPositive")) = "Yes"}
                Groups(g.Name) = g
            Next
            Dim sql = "SELECT l.*, COALESCE(SUM(CASE WHEN v.`$Date` < ? THEN e.`$Amount` END), 0) AS pre_," &
                " COALESCE(SUM(CASE WHEN v.`$Date` >= ? AND v.`$Date` <= ? AND e.`$Amount` < 0 THEN e.`$Amount` END), 0) AS dr_," &
                " COALESCE(SUM(CASE WHEN v.`$Date` >= ? AND v.`$Date` <= ? AND e.`$Amount` > 0 THEN e.`$Amount` END), 0) AS cr_" &
                " FROM tl_ledger l LEFT JOIN (tl_ledgerentry e JOIN tl_voucher v ON v.`$MasterID` = e.`$VoucherID` AND " & InBooks & ")" &
                " ON e.`$LedgerName` = l.`$Name` GROUP BY l.`$Name` ORDER BY l.`$Name`"
            For Each r As DataRow In db.Query(sql, fromDate, fromDate, toDate, fromDate, toDate).Rows
                Dim l As New Acct With {.Name = Str(r("$Name")), .Parent = Str(r("$Parent")), .IsLedger = True, .Row = r,
                    .Op = Dec(r("$OpeningBalance")) + Dec(r("pre_")), .Dr = Dec(r("dr_")), .Cr = Dec(r("cr_"))}
                Ledgers(l.Name) = l
            Next
            For Each g In Groups.Values
                Dim p As Acct = Nothing
                If g.Parent <> "" AndAlso Groups.TryGetValue(g.Parent, p) Then
                    g.Up = p : p.Children.Add(g)
                Else
                    Roots.Add(g)
                End If
            Next
            For Each l In Ledgers.Values
                Dim p As Acct = Nothing
                If l.Parent <> "" AndAlso Groups.TryGetValue(l.Parent, p) Then
                    l.Up = p : p.Children.Add(l)
                    l.Sort = p.Sort
                Else
                    Roots.Add(l)
                End If
            Next
            Dim stk = Stock.Items(db, fromDate, toDate)
            StockOp = -stk.Sum(Function(s) s.OpVal)
            StockCl = -stk.Sum(Function(s) s.ClVal)
            Dim sih As Acct = Nothing
            If Groups.TryGetValue("Stock-in-Hand", sih) Then
                ' The opening stock stands in the trial balance; the closing stock goes to the final accounts.
                sih.Op = StockOp
            End If
            For Each r In Roots
                Total(r)
            Next
            Roots.Sort(Function(a, b) If(a.Sort <> b.Sort, a.Sort.CompareTo(b.Sort), String.Compare(a.Name, b.Name, StringComparison.OrdinalIgnoreCase)))
        End Sub

        Private Sub Total(a As Acct)
            If a.IsLedger Then Return
            For Each c In a.Children
                Total(c)
                a.Op += c.Op : a.Dr += c.Dr : a.Cr += c.Cr
            Next
            a.Children.Sort(Function(x, y) If(x.IsLedger <> y.IsLedger, If(x.IsLedger, 1, -1), If(x.Sort <> y.Sort, x.Sort.CompareTo(y.Sort), String.Compare(x.Name, y.Name, StringComparison.OrdinalIgnoreCase))))
        End Sub

        ''' <summary>Ledgers in the order of the group tree.</summary>
        Public Function LedgersInOrder() As List(Of Acct)
            Dim res As New List(Of Acct)
            For Each r In Roots
                Walk(r, res, True)
            Next
            Return res
        End Function

        ''' <summary>The account and, when explode is set, everything under it, depth first.</summary>
        Public Shared Sub Walk(a As Acct, res As List(Of Acct), ledgersOnly As Boolean, Optional explode As Boolean = True)
            If Not ledgersOnly OrElse a.IsLedger Then res.Add(a)
            If explode OrElse ledgersOnly Then
                For Each c In a.Children
                    Walk(c, res, ledgersOnly, explode)
                Next
            End If
        End Sub

        Public Function Find(name As String) As Acct
            Dim a As Acct = Nothing
            If Ledgers.TryGetValue(name, a) OrElse Groups.TryGetValue(name, a) Then Return a
            Return Nothing
        End Function

        ''' <summary>What $_PrimaryGroup holds on the ODBC side: the nearest predefined (reserved) group.</summary>
        Public Shared Function Reserved(a As Acct) As String
            Dim g = If(a.IsLedger, a.Up, a)
            Do While g IsNot Nothing
                If g.Row IsNot Nothing AndAlso Str(g.Row("$IsReserved")) = "Yes" Then Return g.Name
                g = g.Up
            Loop
            Return ""
        End Function
    End Class
End Namespace
