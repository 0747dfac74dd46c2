' Stand-in for the add-in's update server, which can't be had here: a small HTTP server on this
' machine that answers GET /<file> with that file from its folder (www/ beside the program, or the
' folder named as second argument); the query (the add-in's statistics) is only logged by length.
' The add-in's update host names are fixed in its code: a run points them here with the proxy
' setting that Mono's WebClient reads (http_proxy=http://127.0.0.1:<port>/), so a request for
' http://<update host>/<file> reaches this server. https requests (a tunnel, then TLS) are refused.
'   mono UpdateServer.exe [port (8714)] [folder]
Imports System.Net
Imports System.Text

Module UpdateServer

    Sub Main(ByVal Args() As String)
        Dim Port As Integer = If(Args.Length > 0, CInt(Args(0)), 8714)
        Dim Folder As String = If(Args.Length > 1, Args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "www"))
        Dim Listener As New HttpListener()
        ' Requests through a proxy name the update host, not this machine: every host name is taken.
        Listener.Prefixes.Add("http://*:" & Port & "/")
        Listener.Start()
        Console.WriteLine("Update server on port " & Port & ", files from " & Folder)
        Do
            Dim Context As HttpListenerContext = Listener.GetContext()
            Dim FileName As String = Path.GetFileName(Context.Request.Url.AbsolutePath)
            Dim FilePath As String = Path.Combine(Folder, FileName)
            Dim Status As Integer = 404
            Dim Body() As Byte = Encoding.UTF8.GetBytes("Not found")
            If Context.Request.HttpMethod = "GET" AndAlso FileName <> "" AndAlso File.Exists(FilePath) Then
                Status = 200
                Body = File.ReadAllBytes(FilePath)
            End If
            Console.WriteLine(Now.ToString("HH:mm:ss") & " " & Context.Request.HttpMethod & " " & Context.Request.Url.Host & Context.Request.Url.AbsolutePath &
                              " (query: " & Context.Request.Url.Query.Length & " chars) -> " & Status)
            Context.Response.StatusCode = Status
            Context.Response.ContentLength64 = Body.Length
            Context.Response.OutputStream.Write(Body, 0, Body.Length)
            Context.Response.Close()
        Loop
    End Sub
End Module
