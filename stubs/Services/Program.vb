' Stand-in services for the launcher, on 127.0.0.1 (port 8790 unless --port says otherwise):
' - the Firebase Realtime Database REST API (Database.vb), seeded from stubs/firebase.json;
' - the public IP lookup (GET /ip answers the caller's address);
' - Discord's OAuth2 sign-in and HTTP API (Discord.vb).
' "Services open URL" is the stand-in for the user's browser (stubs/bin/xdg-open runs it).
Module Program

    Sub Main(args As String())
        Console.SetOut(New StreamWriter(Console.OpenStandardOutput()) With {.AutoFlush = True})
        If args.Length = 2 AndAlso args(0) = "open" Then
            Environment.Exit(Browser.Open(args(1)))
        End If

        Dim here = AppDomain.CurrentDomain.BaseDirectory
        Dim opts As New Dictionary(Of String, String) From {
            {"port", "8790"},
            {"seed", Path.Combine(here, "..", "..", "firebase.json")},
            {"discord-ini", Path.Combine(here, "..", "..", "discord.ini")},
            {"user", "standin_user"},
            {"guilds", "200000000000000002"},
            {"approve", "yes"},
            {"client-id", "100000000000000001"},
            {"client-secret", "standin-client-secret"}}
        For i = 0 To args.Length - 2 Step 2
            opts(args(i).TrimStart("-"c)) = args(i + 1)
        Next

        Dim db As New Database(JObject.Parse(File.ReadAllText(opts("seed"))))
        Dim discord As New Discord(opts)
        Dim listener As New HttpListener()
        listener.Prefixes.Add($"http://127.0.0.1:{opts("port")}/")
        listener.Start()
        Console.WriteLine($"services: listening on http://127.0.0.1:{opts("port")}/ (Discord user {opts("user")}, guilds {opts("guilds")}, approve {opts("approve")})")
        Do
            Dim ctx = listener.GetContext()
            Task.Run(Sub() Handle(ctx, db, discord))
        Loop
    End Sub

    Private Sub Handle(ctx As HttpListenerContext, db As Database, discord As Discord)
        Try
            Dim path = ctx.Request.Url.AbsolutePath
            If path = "/ip" Then
                Reply(ctx, 200, ctx.Request.RemoteEndPoint.Address.ToString(), "text/plain")
            ElseIf path.StartsWith("/discord/") Then
                discord.Handle(ctx, path.Substring("/discord".Length))
            ElseIf path.EndsWith(".json") Then
                db.Handle(ctx, path.Substring(0, path.Length - ".json".Length))
            Else
                Reply(ctx, 404, "{""error"":""not found""}")
            End If
        Catch ex As Exception
            Console.WriteLine("services: " & ex.Message)
            Try : Reply(ctx, 500, New JObject(New JProperty("error", ex.Message)).ToString()) : Catch : End Try
        End Try
    End Sub

    Public Sub Reply(ctx As HttpListenerContext, status As Integer, body As String, Optional contentType As String = "application/json")
        Dim bytes = Text.Encoding.UTF8.GetBytes(body)
        ctx.Response.StatusCode = status
        ctx.Response.ContentType = contentType & "; charset=utf-8"
        ctx.Response.ContentLength64 = bytes.Length
        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        ctx.Response.Close()
    End Sub

    Public Function ReadBody(ctx As HttpListenerContext) As String
        Using reader As New StreamReader(ctx.Request.InputStream, Text.Encoding.UTF8)
            Return reader.ReadToEnd()
        End Using
    End Function
End Module
