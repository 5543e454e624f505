' Part of the XML/HTTP stand-in for the accounting program (see Server.vb): voucher collections and
' voucher exports.
Namespace XmlServer
    Public Module Vouchers
        Public Function Collection(r As Req, db As Db) As String
            Return Empty
        End Function
    End Module
End Namespace
