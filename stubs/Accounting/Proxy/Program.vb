' Stand-in for the accounting program's ODBC server: listens where the add-in's connection strings
' point (SERVER={(local)};PORT=9000), passes the MariaDB client/server protocol through to the
' stand-in database and rewrites the accounting program's SQL dialect in the statements it carries.
' The accounting program has no users or databases of its own: every login is made as the stand-in's
' reading user, on its database, whatever the connection string says.
' Usage: mono AcctSqlProxy.exe <listen address> <listen port> <database host> <database port> <user> <database>
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module Program

    Private UpstreamHost As String
    Private UpstreamPort As Integer
    Private LoginUser As String
    Private LoginDatabase As String
    Private ReadOnly LogStatements As Boolean = Environment.GetEnvironmentVariable("ACCT_PROXY_LOG") = "1"

    ' Capability bits the proxy cannot carry through a rewrite: TLS and compression.
    Private Const ClientCompress As Integer = &H20
    Private Const ClientSsl As Integer = &H800
    Private Const ClientConnectWithDb As Integer = &H8
    Private Const ClientSecureConnection As Integer = &H8000
    Private Const ClientPluginAuth As Integer = &H80000
    Private Const ClientLenencAuthData As Integer = &H200000
    Private Const ComQuery As Byte = &H3
    Private Const ComStmtPrepare As Byte = &H16

    Function Main(args As String()) As Integer
        If args.Length < 6 Then
            Console.Error.WriteLine("usage: AcctSqlProxy <listen address> <listen port> <database host> <database port> <user> <database>")
            Return 2
        End If
        UpstreamHost = args(2)
        UpstreamPort = CInt(args(3))
        LoginUser = args(4)
        LoginDatabase = args(5)
        Dim listener As New TcpListener(IPAddress.Parse(args(0)), CInt(args(1)))
        listener.Start()
        Console.WriteLine("listening on " & args(0) & ":" & args(1) & ", database " & UpstreamHost & ":" & UpstreamPort)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Thread(Sub() Serve(client))
            worker.IsBackground = True
            worker.Start()
        Loop
    End Function

    Private Sub Serve(client As TcpClient)
        Dim upstream As TcpClient = Nothing
        Try
            upstream = New TcpClient(UpstreamHost, UpstreamPort)
            client.NoDelay = True
            upstream.NoDelay = True
            Dim up As TcpClient = upstream
            Dim clientStream As NetworkStream = client.GetStream()
            Dim serverStream As NetworkStream = upstream.GetStream()
            Dim toClient As New Thread(Sub() ServerToClient(serverStream, clientStream, client, up))
            toClient.IsBackground = True
            toClient.Start()
            ClientToServer(clientStream, serverStream)
        Catch ex As Exception
        Finally
            client.Close()
            If upstream IsNot Nothing Then upstream.Close()
        End Try
    End Sub

    ' The server's greeting loses the TLS and compression flags; everything after it is copied as is.
    Private Sub ServerToClient(server As Stream, client As Stream, c As TcpClient, u As TcpClient)
        Try
            Dim greeting As Byte() = ReadPacket(server)
            If greeting Is Nothing Then Return
            If greeting.Length > 4 AndAlso greeting(4) = 10 Then
                Dim p As Integer = 5
                While p < greeting.Length AndAlso greeting(p) <> 0
                    p += 1
                End While
                p += 1 + 4 + 8 + 1
                If p + 1 < greeting.Length Then
                    Dim caps As Integer = greeting(p) Or (CInt(greeting(p + 1)) << 8)
                    caps = caps And Not (ClientCompress Or ClientSsl)
                    greeting(p) = CByte(caps And &HFF)
                    greeting(p + 1) = CByte((caps >> 8) And &HFF)
                End If
            End If
            client.Write(greeting, 0, greeting.Length)
            Dim buffer(65535) As Byte
            Do
                Dim n As Integer = server.Read(buffer, 0, buffer.Length)
                If n <= 0 Then Exit Do
                client.Write(buffer, 0, n)
            Loop
        Catch ex As Exception
        Finally
            c.Close()
            u.Close()
        End Try
    End Sub

    ' Commands (packets with sequence number 0) that carry SQL text are rewritten; the rest pass.
    Private Sub ClientToServer(client As Stream, server As Stream)
        Dim login As Byte() = ReadPacket(client)
        If login Is Nothing Then Return
        login = RewriteLogin(login)
        server.Write(login, 0, login.Length)
        Do
            Dim packet As Byte() = ReadPacket(client)
            If packet Is Nothing Then Return
            Dim length As Integer = packet.Length - 4
            ' Only a command that fits in one packet is rewritten. A statement of 0xFFFFFF bytes
            ' or more is split over several packets, and those packets reach the database in the
            ' accounting program's dialect, unchanged.
            If packet(3) = 0 AndAlso length > 1 AndAlso length < &HFFFFFF AndAlso
               (packet(4) = ComQuery OrElse packet(4) = ComStmtPrepare) Then
                Dim sql As String = Encoding.UTF8.GetString(packet, 5, length - 1)
                Dim rewritten As String = DialectRewriter.Rewrite(sql)
                If LogStatements Then Console.WriteLine(sql & "  =>  " & rewritten)
                If rewritten <> sql Then
                    Dim body As Byte() = Encoding.UTF8.GetBytes(rewritten)
                    Dim n As Integer = body.Length + 1
                    ' If the rewritten text would need more than one packet, the original packet
                    ' is sent unchanged rather than split.
                    If n < &HFFFFFF Then
                        Dim fresh(n + 3) As Byte
                        fresh(0) = CByte(n And &HFF)
                        fresh(1) = CByte((n >> 8) And &HFF)
                        fresh(2) = CByte((n >> 16) And &HFF)
                        fresh(3) = 0
                        fresh(4) = packet(4)
                        Buffer.BlockCopy(body, 0, fresh, 5, body.Length)
                        packet = fresh
                    End If
                End If
            End If
            server.Write(packet, 0, packet.Length)
        Loop
    End Sub

    ' The client's handshake response, made for the stand-in's user (no password) and database.
    Private Function RewriteLogin(packet As Byte()) As Byte()
        If packet.Length < 4 + 33 Then Return packet
        Dim caps As Integer = BitConverter.ToInt32(packet, 4)
        Dim p As Integer = 4 + 32
        p = SkipZeroTerminated(packet, p)
        If (caps And ClientLenencAuthData) <> 0 Then
            Dim first As Integer = packet(p)
            Dim n As Long
            If first < &HFB Then
                n = first : p += 1
            ElseIf first = &HFC Then
                n = BitConverter.ToUInt16(packet, p + 1) : p += 3
            ElseIf first = &HFD Then
                n = packet(p + 1) Or (CInt(packet(p + 2)) << 8) Or (CInt(packet(p + 3)) << 16) : p += 4
            Else
                n = BitConverter.ToInt64(packet, p + 1) : p += 9
            End If
            p += CInt(n)
        ElseIf (caps And ClientSecureConnection) <> 0 Then
            p += 1 + packet(p)
        Else
            p = SkipZeroTerminated(packet, p)
        End If
        If (caps And ClientConnectWithDb) <> 0 Then p = SkipZeroTerminated(packet, p)
        Dim rest As Integer = packet.Length - p
        Using ms As New MemoryStream()
            ms.Write(New Byte(3) {}, 0, 4)
            ms.Write(BitConverter.GetBytes(caps Or ClientConnectWithDb), 0, 4)
            ms.Write(packet, 8, 28)
            Dim user As Byte() = Encoding.UTF8.GetBytes(LoginUser)
            ms.Write(user, 0, user.Length)
            ms.WriteByte(0)
            ms.WriteByte(0)
            Dim db As Byte() = Encoding.UTF8.GetBytes(LoginDatabase)
            ms.Write(db, 0, db.Length)
            ms.WriteByte(0)
            If rest > 0 Then ms.Write(packet, p, rest)
            Dim result As Byte() = ms.ToArray()
            Dim length As Integer = result.Length - 4
            result(0) = CByte(length And &HFF)
            result(1) = CByte((length >> 8) And &HFF)
            result(2) = CByte((length >> 16) And &HFF)
            result(3) = packet(3)
            Return result
        End Using
    End Function

    Private Function SkipZeroTerminated(packet As Byte(), p As Integer) As Integer
        While p < packet.Length AndAlso packet(p) <> 0
            p += 1
        End While
        Return p + 1
    End Function

    ' One protocol packet with its 4-byte header, or Nothing at end of stream.
    Private Function ReadPacket(s As Stream) As Byte()
        Dim header(3) As Byte
        If Not ReadExactly(s, header, 0, 4) Then Return Nothing
        Dim length As Integer = header(0) Or (CInt(header(1)) << 8) Or (CInt(header(2)) << 16)
        Dim packet(length + 3) As Byte
        Buffer.BlockCopy(header, 0, packet, 0, 4)
        If Not ReadExactly(s, packet, 4, length) Then Return Nothing
        Return packet
    End Function

    Private Function ReadExactly(s As Stream, buffer As Byte(), offset As Integer, count As Integer) As Boolean
        While count > 0
            Dim n As Integer = s.Read(buffer, offset, count)
            If n <= 0 Then Return False
            offset += n
            count -= n
        End While
        Return True
    End Function

End Module
