' Part of the XML/HTTP stand-in for the accounting program (see Server.vb): the export-data reports,
' dispatched on the report name and computed from the sample company's vouchers.
Imports System.Data
Imports System.Xml.Linq

Namespace XmlServer
    Public Module Reports
        Public Function Answer(r As Req, db As Db) As String
            Dim id = r.Id.Trim().ToUpperInvariant()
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
                        v = a.Primary.Name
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
            Dim onlyTrans = r.RawText.Contains("TBalDebits") AndAlso r.RawText.Contains("Filter")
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
            lines = lines.Where(Function(a) (all AndAlso kind <> "negative") OrElse (If(onlyTrans, a.Dr <> 0 OrElse a.Cr <> 0, a.HasAmounts OrElse a.Cl <> 0))).ToList()
            Dim totDr = lines.Where(Function(a) a.IsLedger OrElse Not ledgerWise).Sum(Function(a) If(a.Up Is Nothing OrElse ledgerWise, a.Dr, 0D))
            Dim totCr = lines.Where(Function(a) a.IsLedger OrElse Not ledgerWise).Sum(Function(a) If(a.Up Is Nothing OrElse ledgerWise, a.Cr, 0D))
            Return Flat(lines.SelectMany(Function(a) AccLine(r, a, totDr, totCr)))
        End Function
    End Module
End Namespace
