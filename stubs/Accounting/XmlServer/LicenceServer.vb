' Stand-in for the licence server the add-in's activation and daily licence check call
' (DalleVex_Activation.ServerUrls.BaseUrl, set through the TCAAT_LICENSING_URL setting): it refuses
' every request, so no licence is ever granted here.
Imports System.Net
Imports System.Text
Imports System.Threading

Namespace XmlServer
    Public Module LicenceServer
        Public Sub Start(port As Integer)
            Dim listener As New HttpListener()
            listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
            listener.Start()
            Dim loopThread As New Thread(
                Sub()
                    Do
                        Dim ctx As HttpListenerContext = listener.GetContext()
                        Dim body = Encoding.UTF8.GetBytes("{""success"":false,""message"":""Licence refused"",""data"":null}")
                        ctx.Response.StatusCode = 403
                        ctx.Response.ContentType = "application/json"
                        ctx.Response.OutputStream.Write(body, 0, body.Length)
                        ctx.Response.Close()
                    Loop
                End Sub)
            loopThread.IsBackground = True
            loopThread.Start()
        End Sub
    End Module
End Namespace
