' Part of the XML/HTTP stand-in for the accounting program (see Server.vb): master objects (ledgers,
' groups, stock items ...) for collections of a master type and for List of Accounts.
Imports System.Data
Imports System.Xml.Linq

Namespace XmlServer
    ''' <summary>
    ''' Builds each object only from the '$' columns of one table row plus ADDRESS.LIST and
    ''' LANGUAGENAME.LIST, so it carries none of the other nested lists that the real program's
    ''' master objects contain.
    ''' </summary>
    Public Module Masters
        Private ReadOnly Tables As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"LEDGER", "tl_ledger"}, {"GROUP", "tl_group"}, {"STOCKITEM", "tl_stockitem"}, {"STOCKGROUP", "tl_stockgroup"},
            {"STOCKCATEGORY", "tl_stockcategory"}, {"COSTCENTRE", "tl_costcentre"}, {"COSTCATEGORY", "tl_costcategory"},
            {"VOUCHERTYPE", "tl_vouchertype"}, {"UNIT", "tl_unit"}, {"GODOWN", "tl_godown"}, {"COMPANY", "tl_company"}}

        ''' <summary>A master row as an object: each column an element named as the column without '$'.</summary>
        Public Function Obj(tag As String, r As DataRow, Optional b As Books = Nothing) As XElement
            Dim x = E(tag)
            x.RemoveNodes()
            For Each c As DataColumn In r.Table.Columns
                If Not c.ColumnName.StartsWith("$") Then Continue For
                Dim n = c.ColumnName.TrimStart("$"c).TrimStart("_"c).ToUpperInvariant()
                If n = "ADDRESS1" OrElse n = "ADDRESS2" OrElse n = "ADDRESS3" Then Continue For
                x.Add(E(n, Str(r(c))))
            Next
            If r.Table.Columns.Contains("$Address1") Then
                x.Add(E("ADDRESS.LIST", {"$Address1", "$Address2", "$Address3"}.Where(Function(a) Str(r(a)) <> "").Select(Function(a) E("ADDRESS", Str(r(a)))).ToArray()))
            End If
            x.Add(E("LANGUAGENAME.LIST", E("NAME.LIST", E("NAME", Str(r("$Name"))))))
            If b IsNot Nothing Then
                Dim a = b.Find(Str(r("$Name")))
                If a IsNot Nothing Then
                    x.SetElementValue("OPENINGBALANCE", Num(a.Op))
                    x.Add(E("CLOSINGBALANCE", Num(a.Cl)))
                End If
            End If
            Return x
        End Function

        Public Function Collection(r As Req, db As Db, type As String) As String
            Dim table As String = Nothing
            If Not Tables.TryGetValue(type.Replace(" ", ""), table) Then Return Empty
            Dim childOf = r.C("CHILDOF")
            Dim rows = If(childOf = "", db.Query("SELECT * FROM " & table & " ORDER BY `$Name`"),
                db.Query("SELECT * FROM " & table & " WHERE `$Parent` = ? ORDER BY `$Name`", childOf))
            Dim b = If(type.ToUpperInvariant().Contains("LEDGER") OrElse type.ToUpperInvariant() = "GROUP", New Books(db, r.FromDate, r.ToDate), Nothing)
            Dim tag = type.ToUpperInvariant().Replace(" ", "")
            Return Data(rows.Rows.Cast(Of DataRow)().Select(Function(x) Obj(tag, x, b)), "COLLECTION")
        End Function

        ''' <summary>List of Accounts: every group and ledger as TALLYMESSAGE/GROUP|LEDGER.</summary>
        Public Function ListOfAccounts(r As Req, db As Db) As String
            Dim b As New Books(db, r.FromDate, r.ToDate)
            Dim res As New List(Of XElement)
            For Each g As DataRow In db.Query("SELECT * FROM tl_group ORDER BY `$SortPosition`, `$Name`").Rows
                res.Add(E("TALLYMESSAGE", Obj("GROUP", g, b)))
            Next
            For Each l As DataRow In db.Query("SELECT * FROM tl_ledger ORDER BY `$Name`").Rows
                res.Add(E("TALLYMESSAGE", Obj("LEDGER", l, b)))
            Next
            Return Data(res)
        End Function
    End Module
End Namespace
