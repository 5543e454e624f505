' Part of the XML/HTTP stand-in for the accounting program (see Server.vb): the GST return summaries
' (GSTR-1 outward, GSTR-2 inward, GSTR-3B), one flat line per table of the return, computed from the
' sample company's sales, purchase, credit-note and debit-note vouchers of the period.
Imports System.Data
Imports System.Xml.Linq

Namespace XmlServer
    Public Module Gst
        ''' <summary>A voucher's GST figures, signed as in the books (Cr positive): taxable value, each tax, invoice value.</summary>
        Private Class GstVch
            Public V As Vch
            Public Base As String
            Public Registered As Boolean, Interstate As Boolean
            Public Taxable As Decimal, Igst As Decimal, Cgst As Decimal, Sgst As Decimal, Cess As Decimal
            Public ReadOnly Property Tax As Decimal
                Get
                    Return Igst + Cgst + Sgst + Cess
                End Get
            End Property
        End Class

        ''' <summary>One table line: the figures of the vouchers given, summed.</summary>
        Private Class Line
            Public Table As String, Particulars As String, Detail As Boolean = True
            Public Vs As New List(Of GstVch)
        End Class

        Private Function Load(r As Req, db As Db) As List(Of GstVch)
            Dim heads = db.Query("SELECT `$Name`, `$GSTDutyHead` FROM tl_ledger WHERE `$GSTType` = 'GST' AND `$GSTDutyHead` <> ''").Rows.Cast(Of DataRow)().
                ToDictionary(Function(x) Str(x(0)), Function(x) Str(x(1)), StringComparer.OrdinalIgnoreCase)
            Dim state = Str(db.Scalar("SELECT `$StateName` FROM tl_company ORDER BY (`$Name` = ?) DESC, (`$IsCurrent` = 'Yes') DESC LIMIT 1", r.Company))
            Dim res As New List(Of GstVch)
            For Each v In Vouchers.Load(db, "v.`$Date` >= ? AND v.`$Date` <= ? AND " & Books.InBooks & " AND t.`$Parent` IN ('Sales', 'Purchase', 'Credit Note', 'Debit Note')", r.FromDate, r.ToDate)
                Dim g As New GstVch With {.V = v, .Base = v.F("base_"), .Registered = v.F("$PartyGSTIN") <> ""}
                For Each x In v.Ledger
                    Dim name = Str(x("$LedgerName")), amount = Dec(x("$Amount")), head As String = Nothing
                    If name = v.F("$PartyLedgerName") Then Continue For
                    If heads.TryGetValue(name, head) Then
                        Select Case head
                            Case "Integrated Tax" : g.Igst += amount
                            Case "Central Tax" : g.Cgst += amount
                            Case "State Tax" : g.Sgst += amount
                            Case Else : g.Cess += amount
                        End Select
                    Else
                        g.Taxable += amount
                    End If
                Next
                Dim place = v.F("$PlaceOfSupply")
                g.Interstate = g.Igst <> 0 OrElse (place <> "" AndAlso Not place.Equals(state, StringComparison.OrdinalIgnoreCase))
                res.Add(g)
            Next
            Return res
        End Function

        ''' <summary>The lines with their figures; lines with no voucher only when showNil (the add-in's ShowNilAmmendments / return format).</summary>
        Private Function Emit(lines As List(Of Line), showNil As Boolean, withCount As Boolean, explode As Boolean, Optional serial As Boolean = False) As String
            Dim res As New List(Of XElement)
            Dim row = Sub(table As String, particulars As String, vs As List(Of GstVch))
                          If serial Then res.Add(E("GSTSERIALNO", table))
                          res.Add(E("GSTTABLENUMBER", table))
                          res.Add(E("GSTVCHPARTICULARS", particulars))
                          If withCount Then res.Add(E("GSTVCHCOUNT", vs.Count.ToString(Inv)))
                          res.Add(E("GSTVCHASSESSABLEVALUE", Amt(vs.Sum(Function(g) g.Taxable))))
                          res.Add(E("GSTVCHIGSTAMOUNT", Amt(vs.Sum(Function(g) g.Igst))))
                          res.Add(E("GSTVCHCGSTAMOUNT", Amt(vs.Sum(Function(g) g.Cgst))))
                          res.Add(E("GSTVCHSGSTAMOUNT", Amt(vs.Sum(Function(g) g.Sgst))))
                          res.Add(E("GSTVCHADDCESSAMOUNT", Amt(vs.Sum(Function(g) g.Cess))))
                          res.Add(E("GSTVCHTOTALTAXAMOUNT", Amt(vs.Sum(Function(g) g.Tax))))
                          If withCount Then res.Add(E("GSTVCHTOTALINVOICEAMOUNT", Amt(vs.Sum(Function(g) g.Taxable + g.Tax))))
                      End Sub
            For Each l In lines
                If l.Vs.Count = 0 AndAlso Not showNil Then Continue For
                row(l.Table, l.Particulars, l.Vs)
                If explode AndAlso l.Detail Then
                    For Each g In l.Vs.Where(Function(x) x.V IsNot Nothing)
                        row("", g.V.F("$PartyLedgerName") & " (" & g.V.F("$VoucherTypeName") & " " & g.V.F("$VoucherNumber") & ", " & DDate(CDate(g.V.Row("$Date"))) & ")", New List(Of GstVch) From {g})
                    Next
                End If
            Next
            Return Flat(res)
        End Function

        Private Function Tbl(table As String, particulars As String, vs As IEnumerable(Of GstVch), Optional detail As Boolean = True) As Line
            Dim x As New Line With {.Table = table, .Particulars = particulars, .Detail = detail}
            x.Vs.AddRange(vs)
            Return x
        End Function

        ''' <summary>GSTR-1: outward supplies (sales invoices and credit notes) by table of the return.</summary>
        Public Function Gstr1(r As Req, db As Db) As String
            Dim all = Load(r, db)
            Dim sales = all.Where(Function(g) g.Base = "Sales").ToList()
            Dim notes = all.Where(Function(g) g.Base = "Credit Note").ToList()
            Dim large = Function(g As GstVch) Not g.Registered AndAlso g.Interstate AndAlso Math.Abs(g.Taxable + g.Tax) > 250000D
            Return Emit(New List(Of Line) From {
                Tbl("4A", "B2B Invoices", sales.Where(Function(g) g.Registered)),
                Tbl("5A", "B2C (Large) Invoices", sales.Where(large)),
                Tbl("7", "B2C (Small) Invoices", sales.Where(Function(g) Not g.Registered AndAlso Not large(g))),
                Tbl("9B", "Credit/Debit Notes (Registered)", notes.Where(Function(g) g.Registered)),
                Tbl("9B", "Credit/Debit Notes (Unregistered)", notes.Where(Function(g) Not g.Registered))},
                r.Flag("GST ShowNilAmmendments"), True, False, True)
        End Function

        ''' <summary>GSTR-2: inward supplies (purchase invoices and debit notes) by table of the return.</summary>
        Public Function Gstr2(r As Req, db As Db) As String
            Dim all = Load(r, db)
            Dim buys = all.Where(Function(g) g.Base = "Purchase").ToList()
            Dim notes = all.Where(Function(g) g.Base = "Debit Note").ToList()
            Return Emit(New List(Of Line) From {
                Tbl("3", "B2B Invoices", buys.Where(Function(g) g.Registered)),
                Tbl("4B", "Inward Supplies from Unregistered Dealers", buys.Where(Function(g) Not g.Registered)),
                Tbl("6C", "Credit/Debit Notes (Registered)", notes.Where(Function(g) g.Registered)),
                Tbl("6C", "Credit/Debit Notes (Unregistered)", notes.Where(Function(g) Not g.Registered))},
                r.Flag("GST ShowNilAmmendments"), True, False)
        End Function

        ''' <summary>GSTewaybill: the sales and purchase invoices of goods with their e-way bill numbers (GSTShowAllNumbers No: those
        ''' still without one): goods' value, taxes (each head apart with GSTeSugamTaxColumnVar), other amounts and invoice value.</summary>
        Public Function EWayBills(r As Req, db As Db) As String
            Dim all = r.Flag("GSTShowAllNumbers", True), apart = r.Flag("GSTeSugamTaxColumnVar", True)
            Dim res As New List(Of XElement)
            For Each g In Load(r, db).Where(Function(x) (x.Base = "Sales" OrElse x.Base = "Purchase") AndAlso x.V.Inv.Count > 0 AndAlso (all OrElse x.V.F("$EWayBillNo") = ""))
                Dim v = g.V, goods = g.V.Inv.Sum(Function(i) Dec(i("$Amount")))
                Dim bought = g.Base = "Purchase" AndAlso Not IsDBNull(v.Row("$ReferenceDate"))
                res.AddRange({E("GSTEWAYANNEXUREDATE", DDate(CDate(v.Row("$Date")))), E("VATPARTYNAME", v.F("$PartyLedgerName")), E("VATPARTYTIN", v.F("$PartyGSTIN")),
                    E("GSTEWAYVCHTYPE", v.F("$VoucherTypeName")), E("VATVOUCHERNO", v.F("$VoucherNumber")), E("VATSUPPLIERINVNO", If(g.Base = "Purchase", v.F("$Reference"), "")),
                    E("GSTSUPPLIERINVDT", If(bought, DDate(CDate(v.Row("$ReferenceDate"))), "")), E("GSTEWAYVALUE", Amt(goods)),
                    E("GSTEWAYIGSTAMOUNT", If(apart, Amt(g.Igst), "")), E("GSTEWAYCGSTAMOUNT", If(apart, Amt(g.Cgst), "")), E("GSTEWAYSGSTAMOUNT", If(apart, Amt(g.Sgst), "")),
                    E("GSTEWAYCESSAMOUNT", If(apart, Amt(g.Cess), "")), E("AMOUNTFIELD", Amt(g.Tax)), E("AMOUNTBASEFIELD", Amt(g.Taxable - goods)),
                    E("VATTOTALVALUE", Amt(g.Taxable + g.Tax)), E("GSTESUGAMNO", v.F("$EWayBillNo"))})
            Next
            Return Flat(res)
        End Function

        ''' <summary>GSTR-3B: by table of the return (vIsGSTTableWiseView) or as an outward / inward / net summary;
        ''' ExplodeFlag adds a line per voucher under each line.</summary>
        Public Function Gstr3b(r As Req, db As Db) As String
            Dim all = Load(r, db)
            Dim outward = all.Where(Function(g) g.Base = "Sales" OrElse g.Base = "Credit Note").ToList()
            Dim inward = all.Where(Function(g) g.Base = "Purchase" OrElse g.Base = "Debit Note").ToList()
            Dim explode = r.Flag("ExplodeFlag")
            If r.Flag("vIsGSTTableWiseView", True) Then
                Return Emit(New List(Of Line) From {
                    Tbl("3.1(a)", "Outward taxable supplies (other than zero rated, nil rated and exempted)", outward.Where(Function(g) g.Tax <> 0)),
                    Tbl("3.1(c)", "Other outward supplies (nil rated, exempted)", outward.Where(Function(g) g.Tax = 0)),
                    Tbl("3.2", "Inter-State supplies made to unregistered persons", outward.Where(Function(g) g.Tax <> 0 AndAlso g.Interstate AndAlso Not g.Registered)),
                    Tbl("4(A)(5)", "All other ITC", inward.Where(Function(g) g.Tax <> 0)),
                    Tbl("4(C)", "Net ITC available", inward.Where(Function(g) g.Tax <> 0), False),
                    Tbl("5", "Inward supplies exempt, nil rated and non-GST", inward.Where(Function(g) g.Tax = 0))},
                    True, False, explode)
            End If
            ' Summary view: outward, inward, and the tax payable after input credit (taxes only, no voucher lines).
            Dim net As New GstVch With {.Igst = all.Sum(Function(g) g.Igst), .Cgst = all.Sum(Function(g) g.Cgst), .Sgst = all.Sum(Function(g) g.Sgst), .Cess = all.Sum(Function(g) g.Cess)}
            Return Emit(New List(Of Line) From {Tbl("", "Outward Supplies", outward), Tbl("", "Inward Supplies", inward), Tbl("", If(net.Tax >= 0, "Tax Payable", "Input Tax Credit Carried Forward"), {net})}, True, False, explode)
        End Function
    End Module
End Namespace
