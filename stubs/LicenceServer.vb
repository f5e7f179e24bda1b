' Stand-in for the vendor's licence server, which can't be had here; it is not the real server.
' It always refuses: every request is answered "address|-1", the caller's address and -1 days,
' as class_checkip reads it. It listens on 127.0.0.1 only; the program reaches it through
' http_proxy=http://127.0.0.1:PORT, so the address in class_checkip stays as it is.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Module LicenceServer
    Sub Main(ByVal args As String())
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 8099)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("Licence stand-in on 127.0.0.1:" & port & ", it refuses every request.")
        Do
            Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                Dim reader As New StreamReader(stream, Encoding.ASCII)
                Console.WriteLine(reader.ReadLine())
                Do While reader.ReadLine() <> ""
                Loop
                Dim address As String = CType(client.Client.RemoteEndPoint, IPEndPoint).Address.ToString()
                Dim body As Byte() = Encoding.ASCII.GetBytes(address & "|-1")
                Dim head As Byte() = Encoding.ASCII.GetBytes("HTTP/1.0 200 OK" & vbCrLf & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                stream.Write(head, 0, head.Length)
                stream.Write(body, 0, body.Length)
            End Using
        Loop
    End Sub
End Module
