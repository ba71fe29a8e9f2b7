''' <summary>
''' Stand-in for the maker's update server, which can't be had here. Started as
''' "UpdateServer.exe PORT VERSION", it answers GET /software/photostacker_latest_version.txt with
''' VERSION and any other path with 404, until it is stopped. The program reaches it through
''' http_proxy=http://127.0.0.1:PORT, which Mono's HttpWebRequest honours.
''' </summary>
Module UpdateServer
    Sub Main(ByVal args() As String)
        Dim listener As New Net.HttpListener()
        ' A proxy-form request keeps the original Host, so only a wildcard prefix takes it.
        listener.Prefixes.Add("http://+:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("update server on port " & args(0) & " answering version " & args(1))
        Dim body() As Byte = Text.Encoding.UTF8.GetBytes(args(1))
        Do
            Dim context As Net.HttpListenerContext = listener.GetContext()
            If context.Request.HttpMethod = "GET" AndAlso context.Request.Url.AbsolutePath = "/software/photostacker_latest_version.txt" Then
                context.Response.OutputStream.Write(body, 0, body.Length)
            Else
                context.Response.StatusCode = 404
            End If
            context.Response.Close()
        Loop
    End Sub
End Module
