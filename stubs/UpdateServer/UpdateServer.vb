' Stand-in for the update server that 检查更新 (Mupdate_Click in src/Form1.vb) reads, which can't be
' had here. It serves the files of a folder over HTTP on 127.0.0.1, found by the path of the
' request's URL, also when the request line names the whole URL as a proxy's client does, and
' answers 404 for a file it doesn't have. The program reaches it through http_proxy.
'     mono UpdateServer.exe [port, 8080] [folder, the current one]
Module UpdateServer
    Sub Main(ByVal args As String())
        Dim port = If(args.Length > 0, Integer.Parse(args(0)), 8080)
        Dim folder = If(args.Length > 1, args(1), ".")
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("Serving {0} on 127.0.0.1:{1}", IO.Path.GetFullPath(folder), port)
        Do
            Using client = listener.AcceptTcpClient(), stream = client.GetStream()
                Dim reader As New IO.StreamReader(stream)
                Dim target = reader.ReadLine().Split(" "c)(1)
                Do Until reader.ReadLine() = ""
                Loop
                Dim file = IO.Path.Combine(folder, New Uri(New Uri("http://localhost/"), target).AbsolutePath.TrimStart("/"c))
                Dim found = IO.File.Exists(file)
                Dim body = If(found, IO.File.ReadAllBytes(file), New Byte() {})
                Dim head = Text.Encoding.ASCII.GetBytes(If(found, "HTTP/1.0 200 OK", "HTTP/1.0 404 Not Found") & vbCrLf &
                                                        "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                stream.Write(head, 0, head.Length)
                stream.Write(body, 0, body.Length)
            End Using
        Loop
    End Sub
End Module
