' Stand-in for the add-in's update server, which can't be had here: a small HTTP server on this
' machine that answers GET /<file> with that file from its folder (www/ beside the program, or the
' folder named as second argument); the query (the add-in's statistics) is only logged by length.
' The add-in's update host names are fixed in its code: a run points them here with the proxy
' setting that Mono's WebClient reads (http_proxy=http://127.0.0.1:<port>/), so a request for
' http://<update host>/<file> reaches this server. An https request comes as the proxy's tunnel
' (CONNECT <host>:443): with a certificate for the update host names (a .pfx without password,
' third argument) the server takes the tunnel, speaks TLS in it and answers the same way.
'   mono UpdateServer.exe [port (8714)] [folder] [certificate.pfx]
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports System.Text

Module UpdateServer

    Private Folder As String
    Private Certificate As X509Certificate2

    Sub Main(ByVal Args() As String)
        Dim Port As Integer = If(Args.Length > 0, CInt(Args(0)), 8714)
        Folder = If(Args.Length > 1, Args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "www"))
        If Args.Length > 2 Then Certificate = New X509Certificate2(Args(2), "")
        Dim Listener As New TcpListener(IPAddress.Any, Port)
        Listener.Start()
        Console.WriteLine("Update server on port " & Port & ", files from " & Folder & If(Certificate Is Nothing, ", no https", ", https for " & Certificate.Subject))
        Do
            Dim Client As TcpClient = Listener.AcceptTcpClient()
            Call New Threading.Thread(Sub() Serve(Client)).Start()
        Loop
    End Sub

    Private Sub Serve(ByVal Client As TcpClient)
        Try
            Using Client
                Dim Stream As Stream = Client.GetStream()
                Dim Request() As String = ReadRequest(Stream)
                Dim Host As String = ""
                If Request(0) = "CONNECT" AndAlso Certificate IsNot Nothing Then
                    ' The tunnel: the client's own TLS check decides whether this certificate fits the host.
                    Host = Request(1).Split(":"c)(0)
                    Send(Stream, "HTTP/1.1 200 Connection established", {})
                    Dim Tls As New SslStream(Stream)
                    Tls.AuthenticateAsServer(Certificate)
                    Stream = Tls
                    Request = ReadRequest(Stream)
                End If
                Dim Url As New Uri(If(Host = "", Request(1), "https://" & Host & Request(1)))
                Dim FileName As String = Path.GetFileName(Url.AbsolutePath)
                Dim FilePath As String = Path.Combine(Folder, FileName)
                Dim Status As String = "404 Not Found"
                Dim Body() As Byte = Encoding.UTF8.GetBytes("Not found")
                If Request(0) = "GET" AndAlso FileName <> "" AndAlso File.Exists(FilePath) Then
                    Status = "200 OK"
                    Body = File.ReadAllBytes(FilePath)
                End If
                Console.WriteLine(Now.ToString("HH:mm:ss") & " " & Request(0) & " " & Url.Scheme & "://" & Url.Host & Url.AbsolutePath &
                                  " (query: " & Url.Query.Length & " chars) -> " & Status.Split(" "c)(0))
                Send(Stream, "HTTP/1.1 " & Status & vbCrLf & "Content-Length: " & Body.Length & vbCrLf & "Connection: close", Body)
            End Using
        Catch ex As Exception
            Console.WriteLine(Now.ToString("HH:mm:ss") & " " & ex.Message)
        End Try
    End Sub

    ''' <summary>The request line's parts (method, target, version); the headers up to the empty line are passed over.</summary>
    Private Function ReadRequest(ByVal Stream As Stream) As String()
        Dim Head As New StringBuilder()
        Do Until Head.ToString().EndsWith(vbCrLf & vbCrLf)
            Dim b As Integer = Stream.ReadByte()
            If b < 0 Then Exit Do
            Head.Append(ChrW(b))
        Loop
        Return Head.ToString().Split({vbCrLf}, StringSplitOptions.None)(0).Split(" "c)
    End Function

    Private Sub Send(ByVal Stream As Stream, ByVal Head As String, ByVal Body() As Byte)
        Dim Bytes() As Byte = Encoding.ASCII.GetBytes(Head & vbCrLf & vbCrLf)
        Stream.Write(Bytes, 0, Bytes.Length)
        Stream.Write(Body, 0, Body.Length)
        Stream.Flush()
    End Sub
End Module
