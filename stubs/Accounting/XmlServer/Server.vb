' Stand-in for the accounting program's XML-over-HTTP interface on port 9000 (the add-in calls the
' program Tally). It answers the add-in's export requests (reports, collections, functions, objects)
' from the sample companies kept in MariaDB (the one a request names, else the open one), and applies
' its import requests to the same data.
' Usage: mono XmlServer.exe [odbc-connection-string] [port]  (start.sh sets ACCT_DB_NAME/ACCT_DB_PORT instead)
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace XmlServer
    Public Module Server
        Public ConnStr As String = "DSN=TallyODBC64_9000"

        Public Sub Main(args As String())
            Dim port As Integer = 9000
            ' start.sh passes the database it started; the connection goes straight to MariaDB (not
            ' through the dialect proxy behind the add-in's DSN).
            Dim dbName = Environment.GetEnvironmentVariable("ACCT_DB_NAME")
            If dbName <> "" Then
                ConnStr = "Driver={MariaDB Unicode};Server=127.0.0.1;Port=" & If(Environment.GetEnvironmentVariable("ACCT_DB_PORT"), "3306") &
                    ";Database=" & dbName & ";User=acct;Password=;"
            End If
            If args.Length > 0 AndAlso args(0) <> "" Then ConnStr = args(0)
            If args.Length > 1 Then port = CInt(args(1))
            Dim listener As New HttpListener()
            For Each h As String In HostNames()
                listener.Prefixes.Add("http://" & h & ":" & port & "/")
            Next
            listener.Start()
            LicenceServer.Start(8766)
            Console.WriteLine("XmlServer listening on " & String.Join(", ", listener.Prefixes))
            Do
                Dim ctx As HttpListenerContext = listener.GetContext()
                ThreadPool.QueueUserWorkItem(Sub(o) Handle(ctx))
            Loop
        End Sub

        ''' <summary>localhost, 127.0.0.1 and this machine's own IPv4 addresses (as the add-in finds them).</summary>
        Private Function HostNames() As List(Of String)
            Dim names As New List(Of String) From {"localhost", "127.0.0.1"}
            Try
                For Each a As IPAddress In Dns.GetHostEntry(Dns.GetHostName()).AddressList
                    If a.AddressFamily = AddressFamily.InterNetwork AndAlso Not names.Contains(a.ToString()) Then names.Add(a.ToString())
                Next
            Catch ex As Exception
            End Try
            Try
                For Each ni As NetworkInformation.NetworkInterface In NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
                    For Each u In ni.GetIPProperties().UnicastAddresses
                        If u.Address.AddressFamily = AddressFamily.InterNetwork AndAlso Not names.Contains(u.Address.ToString()) Then names.Add(u.Address.ToString())
                    Next
                Next
            Catch ex As Exception
            End Try
            Return names
        End Function

        Private Sub Handle(ctx As HttpListenerContext)
            Dim reply As String
            Try
                Dim ms As New MemoryStream()
                ctx.Request.InputStream.CopyTo(ms)
                reply = Answer(Decode(ms.ToArray()))
            Catch ex As Exception
                Console.Error.WriteLine(ex.ToString())
                reply = "<ENVELOPE></ENVELOPE>"
            End Try
            Try
                Dim b As Byte() = Encoding.UTF8.GetBytes(reply)
                ctx.Response.ContentType = "text/xml; charset=utf-8"
                ctx.Response.ContentLength64 = b.Length
                ctx.Response.OutputStream.Write(b, 0, b.Length)
                ctx.Response.OutputStream.Close()
            Catch ex As Exception
                Console.Error.WriteLine(ex.Message)
            End Try
        End Sub

        ''' <summary>The add-in posts UTF-8; UTF-16 (with or without byte order mark) is taken too.</summary>
        Private Function Decode(b As Byte()) As String
            If b.Length >= 2 AndAlso b(0) = &HFF AndAlso b(1) = &HFE Then Return Encoding.Unicode.GetString(b, 2, b.Length - 2)
            If b.Length >= 2 AndAlso b(0) = &HFE AndAlso b(1) = &HFF Then Return Encoding.BigEndianUnicode.GetString(b, 2, b.Length - 2)
            If b.Length >= 2 AndAlso b(1) = 0 Then Return Encoding.Unicode.GetString(b)
            Return Encoding.UTF8.GetString(b).TrimStart(ChrW(&HFEFF))
        End Function

        ''' <summary>Parses the request and hands it to its family; every reply is computed from the data.</summary>
        Public Function Answer(text As String) As String
            Dim r As Req
            Try
                r = New Req(text)
            Catch ex As Exception
                Console.Error.WriteLine("unreadable request: " & ex.Message)
                If text.ToUpperInvariant().Contains("<TALLYREQUEST>IMPORT") Then Return Importer.Refused("Could not read the request: " & ex.Message)
                Return "<ENVELOPE></ENVELOPE>"
            End Try
            Console.WriteLine(Now.ToString("HH:mm:ss") & " " & r.Kind & "/" & r.Type & "/" & r.Id)
            Using db As New Db(ConnStr)
                db.OpenCompany(r.Company)
                r.Bind(db)
                If r.Kind.StartsWith("IMPORT") Then Return Importer.Apply(r, db)
                Select Case r.Type
                    Case "FUNCTION" : Return Functions.Answer(r)
                    Case "OBJECT" : Return Objects.Answer(r, db)
                    Case "COLLECTION" : Return Vouchers.Collection(r, db)
                    Case Else : Return Reports.Answer(r, db)
                End Select
            End Using
        End Function
    End Module
End Namespace
