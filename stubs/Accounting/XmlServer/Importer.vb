' Part of the XML/HTTP stand-in for the accounting program (see Server.vb): import requests for
' masters and vouchers, applied to the MariaDB tables.
Namespace XmlServer
    Public Module Importer
        Public Function Apply(r As Req, db As Db) As String
            Return Refused("not yet")
        End Function

        Public Function Refused(msg As String) As String
            Return "<RESPONSE><CREATED>0</CREATED><ALTERED>0</ALTERED><DELETED>0</DELETED><LASTVCHID>0</LASTVCHID><LASTMID>0</LASTMID><COMBINED>0</COMBINED><IGNORED>0</IGNORED><ERRORS>1</ERRORS><CANCELLED>0</CANCELLED><LINEERROR>" & System.Security.SecurityElement.Escape(msg) & "</LINEERROR></RESPONSE>"
        End Function
    End Module
End Namespace
