' Part of the XML/HTTP stand-in for the accounting program (see Server.vb): single-object exports
' (a ledger's opening and closing balance for the current period).
Imports System.Xml.Linq

Namespace XmlServer
    Public Module Objects
        Public Function Answer(r As Req, db As Db) As String
            If Not r.SubType.Equals("Ledger", StringComparison.OrdinalIgnoreCase) Then Return Empty
            Dim b As New Books(db, r.FromDate, r.ToDate)
            Dim l As Acct = Nothing
            If Not b.Ledgers.TryGetValue(r.Id, l) Then Return Empty
            Return Data({E("TALLYMESSAGE", E("LEDGER", E("NAME", l.Name), E("PARENT", l.Parent),
                E("OPENINGBALANCE", Num(l.Op)), E("CLOSINGBALANCE", Num(l.Cl))))})
        End Function
    End Module
End Namespace
