' Stand-in for the two web servers that the patch finder calls: the service-pack page
' (/servicepacks/) and the patch downloads (/patch/NAME and /Beta/NAME), whatever the host, so
' that it serves as the HTTP proxy. Run as `servicepacks PORT FOLDER`; it serves FOLDER's files,
' and those of FOLDER/Beta under /Beta/.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Module servicepacks

    Sub Main(ByVal args As String())
        Dim folder As String = args(1)
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Do
            Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                Dim reader As New StreamReader(stream, Encoding.ASCII)
                Dim target As String = reader.ReadLine().Split(" "c)(1)
                Do While reader.ReadLine() <> ""
                Loop
                Dim requested As String = New Uri(New Uri("http://host/"), target).AbsolutePath
                Dim name As String = Path.GetFileName(requested)
                Dim served As String = Path.Combine(folder, If(requested.StartsWith("/Beta/"), "Beta", ""), name)
                Dim body As Byte() = Nothing
                If requested = "/servicepacks/" Then
                    Dim links As New StringBuilder("<html><body>")
                    For Each file As String In Directory.GetFiles(folder).Select(AddressOf Path.GetFileName).OrderByDescending(Function(n) n, StringComparer.Ordinal)
                        links.Append("<a href=""http://download.ts2009.com/patch/" & file & """ style=""display:block"">" & file & "</a>")
                    Next
                    body = Encoding.UTF8.GetBytes(links.Append("</body></html>").ToString())
                ElseIf (requested = "/patch/" & name OrElse requested = "/Beta/" & name) AndAlso File.Exists(served) Then
                    body = File.ReadAllBytes(served)
                End If
                Dim status As String = If(body Is Nothing, "404 Not Found", "200 OK")
                If body Is Nothing Then body = Encoding.ASCII.GetBytes(status)
                Dim head As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                stream.Write(head, 0, head.Length)
                stream.Write(body, 0, body.Length)
            End Using
        Loop
    End Sub
End Module
