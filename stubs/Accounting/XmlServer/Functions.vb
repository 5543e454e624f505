' Part of the XML/HTTP stand-in for the accounting program (see Server.vb): the functions the add-in
' evaluates ($$SysInfo, $$LicenseInfo). The stand-in holds no licence of the program: it answers as an
' unlicensed (educational) installation.
Imports System.Xml.Linq

Namespace XmlServer
    Public Module Functions
        Public Function Answer(r As Req) As String
            Dim id = r.Id.Trim().ToUpperInvariant()
            Dim p = If(r.Params.Count > 0, r.Params(0), "")
            Dim result As XElement
            Select Case id
                Case "$$SYSINFO" : result = SysInfo(p)
                Case "$$LICENSEINFO" : result = LicenseInfo(p)
                Case Else : Return Empty
            End Select
            Return Data({result})
        End Function

        ''' <summary>A date result as the add-in unpacks it: RESULT TYPE="Date" JD="n", n + 1 being the serial day.</summary>
        Private Function DateResult(d As Date) As XElement
            Return New XElement("RESULT", New XAttribute("TYPE", "Date"), New XAttribute("JD", CInt(d.Date.ToOADate()) - 1), "")
        End Function

        Private Function SysInfo(p As String) As XElement
            Select Case p.ToUpperInvariant()
                Case "SYSTEMNAME" : Return E("RESULT", Environment.MachineName)
                Case "WINDOWSVERSION" : Return E("RESULT", Environment.OSVersion.ToString())
                Case "WINDOWSUSER" : Return E("RESULT", Environment.UserName)
                Case "APPLICATIONPATH" : Return E("RESULT", AppDomain.CurrentDomain.BaseDirectory)
                Case "CURRENTPATH" : Return E("RESULT", Environment.CurrentDirectory)
                Case "SYSTEMDATE" : Return DateResult(Today)
                Case "SYSTEMTIMEHMS" : Return E("RESULT", Now.ToString("HH:mm:ss", Inv))
                Case Else : Return E("RESULT", "")
            End Select
        End Function

        Private Function LicenseInfo(p As String) As XElement
            Select Case p.ToUpperInvariant()
                Case "ISEDUCATIONALMODE" : Return E("RESULT", "Yes")
                Case "ISLICENSEDMODE", "ISSILVER", "ISGOLD", "ISADMIN" : Return E("RESULT", "No")
                Case "LICSERVERDATE" : Return DateResult(Today)
                Case "LICSERVERTIME" : Return E("RESULT", Now.ToString("HH:mm:ss", Inv))
                Case Else : Return E("RESULT", "")
            End Select
        End Function
    End Module
End Namespace
